' Declares a session contract that opens against a contractor service, closes, and exposes a
' logger, plus an ordered log severity scale.
Option Explicit On : Option Strict On

Public Interface ISession
  Sub Open(ByVal Service As GDta.GDeclaration.EContractorService)
  Sub Open(ByVal Service As GDta.GDeclaration.EContractorService, ByVal ahv As GWSDTACommon.AuthenticationHeader)
  Sub Close()
  ReadOnly Property ControlType As GDta.GDeclaration.EControlType
  ReadOnly Property Logger As ILogger
End Interface

Public Enum LogLevel
  Debug = 0
  Verbose = 1
  Info = 2
  Warning = 3
  [Error] = 4
  ''' <summary>
  ''' Inform and ErrorLevel alias Info and Error, with the same values 2 and 4, so they compare
  ''' equal.
  ''' </summary>
  Inform = Info
  ErrorLevel = [Error]
End Enum

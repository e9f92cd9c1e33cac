''' <summary>The last error of the GBasic objects: its number and the system's text.</summary>
Public Class GError
   Public ErrNumber As Integer
   Public System As String = ""

   Public Sub SetError(ByVal number As Integer, ByVal text As String)
      ErrNumber = number
      System = text
   End Sub

   Public Sub Clear()
      SetError(ErrEnumeration.gDENoError, "")
   End Sub

   ''' <summary>The message text of the last error, when a message file gave one.</summary>
   Public message As New GMessage

   Public Level As EErrorLevel
   Public Source As String = ""
   Public Info As String = ""

   ''' <summary>Records an error of a class's method with its level, number and the key it concerns.</summary>
   Public Sub InitWithString(ByVal Text As String, ByVal Level As EErrorLevel, ByVal ClassName As String, ByVal MethodName As String, ByVal Info As String, ByVal Detail As String, ByVal Number As Integer, ByVal HelpText As String)
      SetError(Number, Text)
      Me.Level = Level
      Source = ClassName & "." & MethodName
      Me.Info = Info
   End Sub
End Class

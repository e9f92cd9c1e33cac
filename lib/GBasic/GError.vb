''' <summary>The last error of the GBasic objects: its number and the system's text.</summary>
Public Class GError
   Public ErrNumber As Integer
   Public System As String = ""

   ''' <summary>Replaces the error by a new one: its number and the system's text, which is its message too.</summary>
   Public Sub SetError(ByVal number As Integer, ByVal text As String)
      InitWithString(text, ErrNumber:=number)
   End Sub

   Public Sub Clear()
      SetError(ErrEnumeration.gDENoError, "")
   End Sub

   Public [Class] As String = ""
   Public Method As String = ""
   Public Info As String = ""
   Public MoreDetails As String = ""
   ''' <summary>Where the error arose: Class.Method.</summary>
   Public Source As String = ""
   Public Level As GDeclaration.EErrorLevel
   Public message As New GMessage

   ''' <summary>Sets the error from the text found in a message file (group, id).</summary>
   Public Sub Init(ByVal Messages As GMMessage, ByVal Group As Integer, ByVal Id As Integer, ByVal Level As GDeclaration.EErrorLevel, ByVal ClassName As String, ByVal Method As String, Optional ByVal Info As String = "", Optional ByVal MoreDetails As String = "", Optional ByVal ErrNumber As Integer = 0, Optional ByVal System As String = "")
      InitWithString(If(Messages Is Nothing, "", Messages.FindMessage(Group, Id)), Level, ClassName, Method, Info, MoreDetails, ErrNumber, System)
      message.Code = Id
   End Sub

   ''' <summary>Sets the error from its text, level and the place where it arose.</summary>
   Public Sub InitWithString(ByVal Text As String, Optional ByVal Level As GDeclaration.EErrorLevel = GDeclaration.EErrorLevel.EEError, Optional ByVal ClassName As String = "", Optional ByVal Method As String = "", Optional ByVal Info As String = "", Optional ByVal MoreDetails As String = "", Optional ByVal ErrNumber As Integer = 0, Optional ByVal System As String = "")
      message = New GMessage With {.Message = Text}
      Me.Level = Level
      [Class] = ClassName
      Me.Method = Method
      Me.Info = Info
      Me.MoreDetails = MoreDetails
      Me.ErrNumber = ErrNumber
      Me.System = If(System = "", Text, System)
      Source = ClassName & "." & Method
   End Sub
End Class

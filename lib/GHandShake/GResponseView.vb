''' <summary>Outcome of a request sent to HS2; an error object comes with KO and ERR.</summary>
Public Class GResponseView
  Public Enum StatusEnum
    OK = 0
    KO = 1
    ERR = 2
  End Enum

  Public Status As StatusEnum = StatusEnum.OK
  Public ErrorText As String = ""

  ''' <summary>The error of a KO or ERR answer; Nothing when all went well.</summary>
  Public ReadOnly Property GBError As GResponseError
    Get
      If Status = StatusEnum.OK Then Return Nothing
      Return New GResponseError(ErrorText)
    End Get
  End Property

  Public Class GResponseError
    Public ReadOnly message As Exception

    Public Sub New(ByVal Text As String)
      message = New Exception(Text)
    End Sub
  End Class
End Class

''' <summary>
''' The status of a device request, with its information text.
''' </summary>
Public Class DevStatusAndInfo
    Public ReadOnly Code As GDeclaration.ERequestStatus
    Public ReadOnly Info As String

    Public Sub New(ByVal code As GDeclaration.ERequestStatus, ByVal info As String)
        Me.Code = code
        Me.Info = info
    End Sub

    Public Sub New(ByVal ex As Exception)
        Me.New(GDeclaration.ERequestStatus.Error, ex.Message)
    End Sub

    Public Overrides Function ToString() As String
        Return Code.ToString() & ": " & Info
    End Function
End Class

''' <summary>
''' Exception type whose three constructors pass their arguments unchanged to the matching base
''' Exception constructors.
''' </summary>
Public Class LockException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class

Namespace GDTAPersist
    ''' <summary>
    ''' Stored as invariant text, with AType set to IntAttribute from the class name.
    ''' </summary>
    Public Class IntAttribute
        Inherits AbstractAttribute

        Public Sub New(key As String, value As Integer)
            MyBase.New(key, value)
        End Sub
    End Class
End Namespace

Namespace GDTAPersist
    ''' <summary>
    ''' An attribute whose value is text, handed to AbstractAttribute as given.
    ''' </summary>
    Public Class StringAttribute
        Inherits AbstractAttribute

        Public Sub New(key As String, value As String)
            MyBase.New(key, value)
        End Sub
    End Class
End Namespace

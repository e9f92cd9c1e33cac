Namespace GDTAPersist
    ''' <summary>
    ''' Saved as True or False text through the invariant culture.
    ''' </summary>
    Public Class BooleanAttribute
        Inherits AbstractAttribute

        Public Sub New(key As String, value As Boolean)
            MyBase.New(key, value)
        End Sub
    End Class
End Namespace

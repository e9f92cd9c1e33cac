Namespace GDTAPersist
    ''' <summary>
    ''' Stored as text like IntAttribute, but AType records LongAttribute.
    ''' </summary>
    Public Class LongAttribute
        Inherits AbstractAttribute

        Public Sub New(key As String, value As Long)
            MyBase.New(key, value)
        End Sub
    End Class
End Namespace

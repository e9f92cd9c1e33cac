Namespace GDTAPersist
    ''' <summary>
    ''' An attribute whose value is an unsigned 64-bit number.
    ''' </summary>
    Public Class ULongAttribute
        Inherits AbstractAttribute

        Public Sub New(key As String, value As ULong)
            MyBase.New(key, value)
        End Sub
    End Class
End Namespace

Namespace GDTAPersist
    ''' <summary>
    ''' Invariant culture text keeps a point as the decimal separator, as in 1.5.
    ''' </summary>
    Public Class DecimalAttribute
        Inherits AbstractAttribute

        Public Sub New(key As String, value As Decimal)
            MyBase.New(key, value)
        End Sub
    End Class
End Namespace

Namespace GDTAPersist
    ''' <summary>
    ''' Only the class name, which goes into AType, sets it apart from DateTimeAttribute in storage.
    ''' </summary>
    Public Class DateAttribute
        Inherits AbstractAttribute

        Public Sub New(key As String, value As Date)
            MyBase.New(key, value)
        End Sub
    End Class
End Namespace

Namespace GDTAPersist
    ''' <summary>The identification that a booked ticket is checked by at the gates.</summary>
    Public MustInherit Class AbstractIdentification
    End Class
End Namespace

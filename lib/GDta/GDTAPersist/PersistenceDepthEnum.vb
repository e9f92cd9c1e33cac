Namespace GDTAPersist
    ''' <summary>How much of an order is read: both read the items, sub items and tickets; Deep also stands for the whole order.</summary>
    Public Enum PersistenceDepthEnum
        Shallow = 0
        Deep = 1
    End Enum
End Namespace

Namespace GDTAPersist
    Public Class ImageAttribute
        Inherits AbstractAttribute

        Public Sub New(key As String, value As Byte())
            MyBase.New(key, value)
        End Sub

        Protected Overrides ReadOnly Property TextValue As String
            Get
                ' Stored as base64 like BinaryAttribute, but AttributeTypeId and MimeType stay
                ' Nothing, as this class does not set them.
                Return Convert.ToBase64String(DirectCast(Value, Byte()))
            End Get
        End Property
    End Class
End Namespace

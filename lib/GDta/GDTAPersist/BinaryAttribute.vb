Namespace GDTAPersist
    ''' <summary>Bytes of a given type (a document, a picture) with their MIME type.</summary>
    Public Class BinaryAttribute
        Inherits AbstractAttribute

        ''' <summary>
        ''' Keeps the type id and MIME type in the overriding properties, which SaveAll writes to
        ''' AttributeTypeId and MimeType.
        ''' </summary>
        Public Sub New(key As String, value As Byte(), attributeTypeId As String, mimeType As String)
            MyBase.New(key, value)
            Me.AttributeTypeId = attributeTypeId
            Me.MimeType = mimeType
        End Sub

        Protected Overrides ReadOnly Property TextValue As String
            Get
                ' Base64 text; for example, bytes 1, 2, 3 become AQID. A Nothing value makes
                ' ToBase64String throw.
                Return Convert.ToBase64String(DirectCast(Value, Byte()))
            End Get
        End Property

        Protected Overrides ReadOnly Property AttributeTypeId As String
        Protected Overrides ReadOnly Property MimeType As String
    End Class
End Namespace

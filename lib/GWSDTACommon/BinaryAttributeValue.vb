''' <summary>
''' Attribute value of raw bytes with their MIME type; the bytes are serialized as base64.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class BinaryAttributeValue
    Inherits AttributeValue

    Public Property Value As Byte()
    Public Property Mimetype As String
End Class

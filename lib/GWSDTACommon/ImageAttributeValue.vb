''' <summary>
''' An attribute value whose payload is an Image of raw bytes.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class ImageAttributeValue
    Inherits AttributeValue

    Public Property Value As Image
End Class

''' <summary>
''' An attribute value that carries a signed 32-bit integer as its payload.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class IntAttributeValue
    Inherits AttributeValue

    Public Property Value As Integer
End Class

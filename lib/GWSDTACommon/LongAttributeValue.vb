''' <summary>
''' An attribute value that carries a signed 64-bit integer as its payload.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class LongAttributeValue
    Inherits AttributeValue

    Public Property Value As Long
End Class

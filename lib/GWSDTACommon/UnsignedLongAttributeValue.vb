''' <summary>
''' An attribute value that carries an unsigned 64-bit integer as its payload.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class UnsignedLongAttributeValue
    Inherits AttributeValue

    Public Property Value As ULong
End Class

''' <summary>
''' Attribute value of a decimal number, kept exact rather than as floating point.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class DecimalAttributeValue
    Inherits AttributeValue

    Public Property Value As Decimal
End Class

''' <summary>
''' Attribute value of a date; the "date" data type writes only the day, without a time.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class DateAttributeValue
    Inherits AttributeValue

    <XmlElement(DataType:="date")> Public Property Value As Date
End Class

''' <summary>
''' Attribute value of a date with its time, written as an XML dateTime.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class DateTimeAttributeValue
    Inherits AttributeValue

    Public Property Value As Date
End Class

''' <summary>
''' Attribute value holding a true or false flag.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class BooleanAttributeValue
    Inherits AttributeValue

    Public Property Value As Boolean
End Class

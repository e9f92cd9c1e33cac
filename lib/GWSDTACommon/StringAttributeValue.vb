''' <summary>
''' An attribute value that carries free text as its payload.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class StringAttributeValue
    Inherits AttributeValue

    Public Property Value As String
End Class

''' <summary>
''' A plain text key and value attached to a contact, unlike the typed Attribute.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class ContactAttribute
    Public Property AttributeKey As String
    Public Property AttributeValue As String
End Class

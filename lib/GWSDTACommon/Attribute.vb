''' <summary>
''' A keyed attribute whose Value is one of the typed AttributeValue subclasses.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class Attribute
    Public Property Key As String
    Public Property AttributeTypeId As String
    Public Property Value As AttributeValue
End Class

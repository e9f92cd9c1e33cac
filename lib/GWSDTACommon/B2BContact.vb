''' <summary>
''' A business contact: Contact's common fields plus a name, a description, an additional name, an
''' Iban and a UID.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class B2BContact
    Inherits Contact

    Public Property Name As String
    Public Property Description As String
    Public Property AdditionalName As String
    Public Property Iban As String
    Public Property UID As String
End Class

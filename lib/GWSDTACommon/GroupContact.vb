''' <summary>
''' A contact for a group, adding a name and a description to Contact.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class GroupContact
    Inherits Contact

    Public Property Name As String
    Public Property Description As String
End Class

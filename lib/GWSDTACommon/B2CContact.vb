''' <summary>
''' A private person's contact, adding name parts, gender, birth date, nationality, mailing consent
''' and a photo to Contact.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class B2CContact
    Inherits Contact

    Public Property Title As String
    Public Property FirstName As String
    Public Property MiddleName As String
    Public Property LastName As String
    Public Property AdditionalFirstName As String
    Public Property AdditionalLastName As String
    Public Property Gender As GenderTypeEnum
    ''' <summary>
    ''' Gender is written only when this is True, and reading sets it when the element is present;
    ''' the flag itself is never written.
    ''' </summary>
    <XmlIgnore> Public Property GenderSpecified As Boolean
    Public Property BirthDate As Date
    ''' <summary>
    ''' Plays the same role for BirthDate.
    ''' </summary>
    <XmlIgnore> Public Property BirthDateSpecified As Boolean
    Public Property Nationality As Nationality
    Public Property AcceptsMailing As Boolean
    Public Property Photo As Image
End Class

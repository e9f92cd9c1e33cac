''' <summary>
''' Fields common to every kind of contact; the XmlInclude list lets the serializer write and read
''' the B2C, B2B and group subtypes in a Contact's place.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales"), XmlInclude(GetType(B2CContact)), XmlInclude(GetType(B2BContact)), XmlInclude(GetType(GroupContact))>
Public Class Contact
    Public Property Id As String
    ''' <summary>
    ''' Serialized under exactly this lower-case name.
    ''' </summary>
    Public Property externalContactId As String
    Public Property Abbreviation As String
    Public Property Salutation As String
    Public Property Phone As String
    Public Property MobilePhone As String
    Public Property Fax As String
    Public Property Email As String
    Public Property WebSite As String
    ''' <summary>
    ''' Serialized as a wrapper element with one child per address.
    ''' </summary>
    Public Property Addresses As Address()
    Public Property Attributes As ContactAttribute()
End Class

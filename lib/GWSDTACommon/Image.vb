''' <summary>
''' Holds the raw bytes of an image carried as an attribute value.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common")>
Public Class Image
    Public Property Data As Byte()
End Class

''' <summary>
''' Product catalog of a contract, kept as XML in the DTA database.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractor"), XmlRoot(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractor")>
Public Class Catalog
    ''' <summary>The stored document's content, passed on as it is.</summary>
    <XmlAnyElement> Public Property Any As XmlElement()
    <XmlAnyAttribute> Public Property AnyAttr As XmlAttribute()
End Class

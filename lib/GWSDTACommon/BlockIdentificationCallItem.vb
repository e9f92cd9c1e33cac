''' <summary>
''' One item of a block call: the identification to block and the reason.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common")>
Public Class BlockIdentificationCallItem
    Public Property Identification As Identification
    Public Property Reason As String
End Class

''' <summary>
''' The SOAP header every call but GetVersion carries; Mono names the header element after the type.
''' </summary>
<XmlRoot("AuthenticationHeader", Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractorservice")>
Public Class AuthenticationHeader
    Inherits SoapHeader

    Public Property ClientId As String
    Public Property UserName As String
    Public Property Password As String
    Public Property ContractorId As String
End Class

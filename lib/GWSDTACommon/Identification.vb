''' <summary>
''' A data carrier or barcode that identifies a ticket; ToString names it for logs and matching.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common"), XmlInclude(GetType(DataCarrierDescriptor)), XmlInclude(GetType(BarcodeIdentification))>
Public MustInherit Class Identification
End Class

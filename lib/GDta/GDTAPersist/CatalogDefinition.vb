Namespace GDTAPersist
    ''' <summary>
    ''' The catalog that a partner sells under a contract, found from the partner's credentials (row of
    ''' CatalogDefinition).
    ''' </summary>
    Public Class CatalogDefinition
        Public Property PartnerCompanyCode As String
        Public Property PartnerCode As String
        Public Property ContractCompanyCode As String
        Public Property ContractCode As String
        Public Property CatalogInsertDate As Date

        ''' <summary>The catalog whose client id, user name and password are these, or Nothing.</summary>
        Public Shared Function Find(clientId As String, userName As String, password As String, mdb As GMDB) As CatalogDefinition
            For Each row In Query(mdb, "SELECT * FROM CatalogDefinition WHERE ClientId=? AND UserName=? AND Password=?", clientId, userName, password)
                Return New CatalogDefinition With {
                    .PartnerCompanyCode = Text(row, "PartnerCompanyCode"), .PartnerCode = Text(row, "PartnerCode"),
                    .ContractCompanyCode = Text(row, "ContractCompanyCode"), .ContractCode = Text(row, "ContractCode"),
                    .CatalogInsertDate = DateValue(row, "CatalogInsertDate")}
            Next
            Return Nothing
        End Function
    End Class
End Namespace

Namespace GDTAPersist
    ''' <summary>
    ''' A ticket of a contract's catalog: product, consumer and price category, and the product code that the
    ''' access-control system knows it by (row of PublishedTicket).
    ''' </summary>
    Public Class PublishedTicket
        Public Property ProductId As String
        Public Property ConsumerCategoryId As String
        Public Property PriceCategoryId As String
        Public Property ACProductCode As String

        Public Shared Function RetrieveAll(catalog As CatalogDefinition, mdb As GMDB) As List(Of PublishedTicket)
            Dim result As New List(Of PublishedTicket)
            For Each row In Query(mdb, "SELECT * FROM PublishedTicket WHERE ContractCompanyCode=? AND ContractCode=?", catalog.ContractCompanyCode, catalog.ContractCode)
                result.Add(New PublishedTicket With {
                    .ProductId = Text(row, "ProductId"), .ConsumerCategoryId = Text(row, "ConsumerCategoryId"),
                    .PriceCategoryId = Text(row, "PriceCategoryId"), .ACProductCode = Text(row, "ACProductCode")})
            Next
            Return result
        End Function
    End Class
End Namespace

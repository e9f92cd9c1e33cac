''' <summary>
''' A published ticket as a dictionary key: the contract of its catalog, its product, consumer and price category.
''' </summary>
Friend Class PublishedTicketKey

    Private ReadOnly _key As String

    Public Sub New(catalog As CatalogDefinition, productId As String, consumerCategoryId As String, priceCategoryId As String)
        _key = String.Join(vbTab, catalog.ContractCompanyCode, catalog.ContractCode, productId, consumerCategoryId, priceCategoryId)
    End Sub

    Public Sub New(catalog As CatalogDefinition, publishedTicket As PublishedTicket)
        Me.New(catalog, publishedTicket.ProductId, publishedTicket.ConsumerCategoryId, publishedTicket.PriceCategoryId)
    End Sub

    Public Overrides Function Equals(obj As Object) As Boolean
        Return TypeOf obj Is PublishedTicketKey AndAlso DirectCast(obj, PublishedTicketKey)._key = _key
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return _key.GetHashCode()
    End Function

End Class

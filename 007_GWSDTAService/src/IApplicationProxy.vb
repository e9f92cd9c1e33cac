' Looks up published tickets in a catalog, either from product, consumer and price category IDs or
' from an order item. It also returns the config for a company code, which Session uses at login.
Imports GDta.GDTAPersist

Public Interface IApplicationProxy

    Function GetPublishedTicket(productId As String, consumerCategoryId As String, priceCategoryId As String,
                                catalog As CatalogDefinition, database As Database, logger As ILogger) As PublishedTicket
    Function GetPublishedTicket(ticketOrderItem As TicketOrderItem,
                                catalog As CatalogDefinition, database As Database, logger As ILogger) As PublishedTicket

    Function GetConfig(companyCode As String) As Config

End Interface

Imports GDta

''' <summary>
''' What the application reads once at start and every session shares: the config of each company, and the
''' published tickets of each catalog, cached by PublishedTicketProxy.
''' </summary>
Public Class ApplicationProxy
    Implements IApplicationProxy

    Private ReadOnly _configs As New Dictionary(Of String, Config)
    Private ReadOnly _publishedTickets As New PublishedTicketProxy()

    ''' <summary>Reads the config of every company that has one.</summary>
    Public Sub Load(db As Database)
        For Each companyConfig In db.GetAllConfigs()
            Dim config = db.RetrieveConfig(companyConfig.CompanyCode.Value)
            If config IsNot Nothing Then _configs(config.CompanyCode) = config
        Next
    End Sub

    Public Function GetConfigs() As IEnumerable(Of Config)
        Return _configs.Values
    End Function

    Public Function GetConfig(companyCode As String) As Config Implements IApplicationProxy.GetConfig
        Dim config As Config = Nothing
        _configs.TryGetValue(companyCode, config)
        Return config
    End Function

    Public Function GetPublishedTicket(productId As String, consumerCategoryId As String, priceCategoryId As String,
                                       catalog As CatalogDefinition, database As Database, logger As ILogger) As PublishedTicket Implements IApplicationProxy.GetPublishedTicket
        Return _publishedTickets.GetPublishedTicket(productId, consumerCategoryId, priceCategoryId, catalog, database, logger)
    End Function

    Public Function GetPublishedTicket(ticketOrderItem As TicketOrderItem,
                                       catalog As CatalogDefinition, database As Database, logger As ILogger) As PublishedTicket Implements IApplicationProxy.GetPublishedTicket
        With ticketOrderItem
            Return GetPublishedTicket(.ProductId, .ConsumerCategoryId, .PriceCategoryId, catalog, database, logger)
        End With
    End Function

End Class

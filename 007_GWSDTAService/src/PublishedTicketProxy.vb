' Caches published tickets per catalog, so that lookups by product, consumer category and price
' category avoid the database. Each catalog gets a repository built from one database read. The
' repository is rebuilt when the catalog's insert date is newer than the date it was loaded with.
' Every call logs a Debug message describing the search and its outcome.
Imports GDta
Imports GDta.GDTAPersist

Friend Class PublishedTicketProxy

    Private ReadOnly _index As Dictionary(Of CatalogKey, PublishedTicketRepository)

    Public Sub New()
        _index = New Dictionary(Of CatalogKey, PublishedTicketRepository)
    End Sub

    Public Function GetPublishedTicket(productId As String, consumerCategoryId As String, priceCategoryId As String, catalog As CatalogDefinition, database As Database, logger As ILogger) As PublishedTicket

        Dim msgBuilder As New MessageBuilder(String.Format("Proxy: Search PublishedTicket for product '{0}'", productId))
        Try

            Dim key As New CatalogKey(catalog)

            Dim repository As PublishedTicketRepository = Nothing
            ' The lock guards only the shared index; the database read happens outside it, so two
            ' threads may load the same catalog and the last one stored wins.
            SyncLock _index
                _index.TryGetValue(key, repository)
            End SyncLock

            If (repository Is Nothing OrElse repository.CatalogInsertDate < catalog.CatalogInsertDate) Then
                ' Repeats the date test only to note reloads in the log; a first load adds no
                ' note.
                If repository IsNot Nothing AndAlso repository.CatalogInsertDate < catalog.CatalogInsertDate Then
                    msgBuilder.Append(String.Format("data reloading for catalog '{0}-{1}'", catalog.ContractCompanyCode, catalog.ContractCode))
                End If

                Dim tickets = database.RetrievePublishedTickets(catalog)
                repository = New PublishedTicketRepository(catalog, tickets)
                SyncLock _index
                    _index(key) = repository
                End SyncLock
            End If

            ' Returns Nothing when no ticket has this key.
            Dim publishedTicket = repository.GetPublishedTicket(New PublishedTicketKey(catalog, productId, consumerCategoryId, priceCategoryId))

            msgBuilder.AppendSearchResult(publishedTicket)
            Return publishedTicket

        Catch ex As DatabaseException
            msgBuilder.AppendFailure()
            ' Database failures are marked in the message and rethrown; the Finally block still
            ' logs the message.
            Throw
        Finally
            LoggerExtensions.Trace(logger, LogLevel.Debug, msgBuilder)
        End Try

    End Function

    Private Class PublishedTicketRepository

        Private _CatalogInsertDate As Date

        Public ReadOnly Property CatalogInsertDate As Date
            Get
                Return _CatalogInsertDate
            End Get
        End Property

        Private ReadOnly _index As Dictionary(Of PublishedTicketKey, PublishedTicket)

        Public Sub New(catalog As CatalogDefinition, tickets As IEnumerable(Of PublishedTicket))
            _index = New Dictionary(Of PublishedTicketKey, PublishedTicket)
            _CatalogInsertDate = catalog.CatalogInsertDate

            For Each pt In tickets
                ' Tickets that produce the same key overwrite earlier ones, so the last one read
                ' is kept.
                _index(New PublishedTicketKey(catalog, pt)) = pt
            Next
        End Sub

        Public Function GetPublishedTicket(key As PublishedTicketKey) As PublishedTicket
            Dim result As PublishedTicket = Nothing
            If _index.TryGetValue(key, result) Then
                Return result
            End If
            Return Nothing
        End Function

    End Class

End Class

Namespace GDTAPersist
    ''' <summary>
    ''' A booked order of a partner under a contract (row of DTAOrder) with its main items; a cancellation is an
    ''' order of its own whose CanceledId names the booked one.
    ''' </summary>
    Public Class Order
        Public Property Id As String
        ''' <summary>
        ''' Set on a cancellation order to the booked order's id, and AddNew passes it through
        ''' DBText.
        ''' </summary>
        Public Property CanceledId As String
        Public Property [Date] As Date
        Public Property PaymentTransactionCode As String
        Public Property VoucherNumber As String
        Public Property ConfirmationNumber As String
        Public Property DeliveryMode As EDeliveryMode
        Public Property ContactId As String
        Public Property TicketSellerId As String
        Public Property TicketSellerName As String
        ''' <summary>
        ''' Saved with an empty Owner_Id, which keeps them apart from item attributes saved under
        ''' their item's Id.
        ''' </summary>
        Public Property Attributes As New List(Of AbstractAttribute)
        ''' <summary>
        ''' Holds main items only; their sub items hang on each item's own OrderItems.
        ''' </summary>
        Public Property OrderItems As New List(Of AbstractOrderItem)

        ''' <summary>A copy with lists of its own, holding the same items.</summary>
        Public Function Clone() As Order
            ' The lists are new, so adding or removing items on the copy leaves the original's
            ' lists as they were, but the items inside are shared objects.
            Dim copy = DirectCast(MemberwiseClone(), Order)
            copy.Attributes = New List(Of AbstractAttribute)(Attributes)
            copy.OrderItems = New List(Of AbstractOrderItem)(OrderItems)
            Return copy
        End Function

        ''' <summary>The first order booked with this id under the catalog's partner and contract, or Nothing.</summary>
        Public Shared Function RetrieveFirstOrderById(catalog As CatalogDefinition, orderId As String, depth As PersistenceDepthEnum, mdb As GMDB) As Order
            ' When several DTAOrder rows of the contract carry this id, ordering by OrderDate and
            ' taking the first row returns the earliest one.
            Return Load(mdb, "SELECT * FROM DTAOrder WHERE PartnerCompanyCode=? AND PartnerCode=? AND ContractCompanyCode=? AND ContractCode=? AND Id=? ORDER BY OrderDate",
                        catalog.PartnerCompanyCode, catalog.PartnerCode, catalog.ContractCompanyCode, catalog.ContractCode, orderId)
        End Function

        ''' <summary>The order that booked the item, or Nothing.</summary>
        Public Shared Function RetrieveOrderOfItem(partnerCompanyCode As String, partnerCode As String, orderItemId As String, depth As PersistenceDepthEnum, mdb As GMDB) As Order
            ' Matches only items with OperationType 0, so an id found only on other operations
            ' gives Nothing.
            Return Load(mdb, "SELECT o.* FROM DTAOrder o JOIN OrderItem oi ON oi.PartnerCompanyCode=o.PartnerCompanyCode AND oi.PartnerCode=o.PartnerCode AND oi.Order_Id=o.Id " &
                        "WHERE o.PartnerCompanyCode=? AND o.PartnerCode=? AND oi.Id=? AND oi.OperationType=0", partnerCompanyCode, partnerCode, orderItemId)
        End Function

        Private Shared Function Load(mdb As GMDB, sql As String, ParamArray values() As Object) As Order
            ' Reads the first row only and returns inside the loop; no rows give Nothing.
            For Each row In Query(mdb, sql, values)
                Dim order As New Order With {
                    .Id = Text(row, "Id"), .CanceledId = Text(row, "CanceledId"), .Date = DateValue(row, "OrderDate"),
                    .PaymentTransactionCode = Text(row, "PaymentTransactionCode"), .VoucherNumber = Text(row, "VoucherNumber"),
                    .ConfirmationNumber = Text(row, "ConfirmationNumber"), .DeliveryMode = CType(Number(row, "DeliveryMode"), EDeliveryMode),
                    .ContactId = Text(row, "ContactId"), .TicketSellerId = Text(row, "TicketSellerId"), .TicketSellerName = Text(row, "TicketSellerName")}
                ' Main items are the rows whose Main_Id is NULL, in saved Position order, and
                ' LoadAll then adds their sub items.
                order.OrderItems.AddRange(AbstractOrderItem.LoadAll(mdb, "SELECT * FROM OrderItem WHERE PartnerCompanyCode=? AND PartnerCode=? AND Order_Id=? AND Main_Id IS NULL ORDER BY Position",
                                                                    Text(row, "PartnerCompanyCode"), Text(row, "PartnerCode"), order.Id))
                Return order
            Next
            Return Nothing
        End Function

        ''' <summary>Stores the order, its items, their sub items and tickets, and the attributes of each.</summary>
        Public Shared Function AddNew(partner As GPartner, catalog As CatalogDefinition, order As Order, mdb As GMDB, commit As Boolean) As Boolean
            ' The partner codes come from partner and the contract codes from catalog. Column
            ' names and values must stay in the same order.
            Dim ok = Insert(mdb, "DTAOrder", "Id,PartnerCompanyCode,PartnerCode,ContractCompanyCode,ContractCode,CanceledId,OrderDate,PaymentTransactionCode,VoucherNumber,ConfirmationNumber,DeliveryMode,ContactId,TicketSellerId,TicketSellerName",
                            order.Id, partner.CompanyCode.Value, partner.Code.Value, catalog.ContractCompanyCode, catalog.ContractCode, DBText(order.CanceledId), DBDate(order.Date),
                            order.PaymentTransactionCode, order.VoucherNumber, order.ConfirmationNumber, CInt(order.DeliveryMode), order.ContactId, order.TicketSellerId, order.TicketSellerName)
            ' Attributes are written only if the order row was inserted.
            ok = ok AndAlso AbstractAttribute.SaveAll(order.Attributes, partner, order.Id, "", mdb)
            For position = 0 To order.OrderItems.Count - 1
                ' Each main item gets Nothing as Main_Id and its index as Position, which Load's
                ' Main_Id IS NULL and ORDER BY Position rely on. After the first failure the
                ' remaining items are skipped.
                If ok Then ok = order.OrderItems(position).Save(partner, order.Id, Nothing, position, mdb)
            Next
            Return ok
        End Function
    End Class
End Namespace

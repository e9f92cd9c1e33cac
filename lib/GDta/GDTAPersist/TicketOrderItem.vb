Namespace GDTAPersist
    ''' <summary>An item of tickets: one TicketItem a ticket, each cancelled on its own.</summary>
    Public Class TicketOrderItem
        Inherits AbstractOrderItem

        Public Property ValidFrom As Date
        ''' <summary>
        ''' True when the loaded ValidFrom is not Date.MinValue, which is DateValue's value for
        ''' NULL; when False, KindValues stores NULL.
        ''' </summary>
        Public Property ValidFromSpecified As Boolean
        Public Property IsDepotTicket As Boolean
        Public Property TicketItems As New List(Of TicketItem)

        Public Overrides Function Clone() As Object
            Dim copy = DirectCast(MyBase.Clone(), TicketOrderItem)
            ' A new list, so adding or removing tickets on the copy leaves the original's list
            ' alone; the TicketItem objects stay shared.
            copy.TicketItems = New List(Of TicketItem)(TicketItems)
            Return copy
        End Function

        Public Overrides Function CreateCancelationItem(errorCode As Integer, errorMessage As String) As AbstractOrderItem
            Dim item = DirectCast(MyBase.CreateCancelationItem(errorCode, errorMessage), TicketOrderItem)
            ' Each ticket gets its own cancellation copy with the same error.
            item.TicketItems = TicketItems.Select(Function(t) t.CreateCancelationItem(errorCode, errorMessage)).ToList()
            Return item
        End Function

        Protected Overrides Sub Load(row As GMDBResultSet, mdb As GMDB)
            ValidFrom = DateValue(row, "ValidFrom")
            ValidFromSpecified = ValidFrom <> Date.MinValue
            IsDepotTicket = Number(row, "IsDepotTicket") <> 0
            ' Uses this item's Id, which must be loaded before Load runs, together with the row's
            ' partner and order keys.
            TicketItems.AddRange(TicketItem.LoadAll(mdb, Text(row, "PartnerCompanyCode"), Text(row, "PartnerCode"), Text(row, "Order_Id"), Id))
        End Sub

        Protected Overrides Function KindValues() As Dictionary(Of String, Object)
            Return New Dictionary(Of String, Object) From {
                {"ItemType", "T"}, {"ValidFrom", If(ValidFromSpecified, DBDate(ValidFrom), Nothing)}, {"IsDepotTicket", CInt(IsDepotTicket)}}
        End Function

        Protected Overrides Function SaveKind(partner As GPartner, orderId As String, mdb As GMDB) As Boolean
            ' All stops at the first ticket whose Save fails, so the rest are not saved and the
            ' result is False; an empty list gives True.
            Return TicketItems.All(Function(t) t.Save(partner, orderId, Id, OperationType, mdb))
        End Function
    End Class
End Namespace

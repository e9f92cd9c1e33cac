Namespace GDTAPersist
    ''' <summary>
    ''' An item of an order (row of OrderItem; ItemType T for a ticket item), with its sub items, which have the
    ''' main item's id in Main_Id.
    ''' </summary>
    Public MustInherit Class AbstractOrderItem
        Public Property Id As String
        Public Property ProductId As String
        Public Property ContactId As String
        Public Property ConsumerCategoryId As String
        Public Property PriceCategoryId As String
        Public Property Quantity As Integer
        Public Property TicketPrice As Decimal
        Public Property CurrencyCode As String
        Public Property OrderType As EOrderType
        Public Property OperationType As EOperationType
        Public Property IsSubItem As Boolean
        ''' <summary>
        ''' Saved by Save with Owner_Id equal to this item's Id.
        ''' </summary>
        Public Property Attributes As New List(Of AbstractAttribute)
        ''' <summary>
        ''' Sub items. LoadAll fills them only for main items, and Save stores them with this Id as
        ''' Main_Id.
        ''' </summary>
        Public Property OrderItems As New List(Of AbstractOrderItem)

        ''' <summary>A copy with lists of its own, holding the same sub items and tickets.</summary>
        Public Overridable Function Clone() As Object
            ' MemberwiseClone copies the scalar properties but would share both lists, so each
            ' gets a new list. The items and attributes inside are still the same objects, so
            ' changing a sub item through the copy also changes it in the original.
            Dim copy = DirectCast(MemberwiseClone(), AbstractOrderItem)
            copy.Attributes = New List(Of AbstractAttribute)(Attributes)
            copy.OrderItems = New List(Of AbstractOrderItem)(OrderItems)
            Return copy
        End Function

        ''' <summary>The item of a cancellation order that records the cancellation of this one.</summary>
        Public Overridable Function CreateCancelationItem(errorCode As Integer, errorMessage As String) As AbstractOrderItem
            ' Working on a clone leaves the booked item unchanged. Clearing OrderItems empties
            ' only the clone's own list, while Attributes and all scalar values carry over.
            Dim item = DirectCast(Clone(), AbstractOrderItem)
            item.OperationType = EOperationType.CANCEL_PRODUCT
            item.OrderItems.Clear()
            Return item
        End Function

        ''' <summary>The booked item with this id of the partner, or Nothing.</summary>
        Public Shared Function Retrieve(partner As GPartner, orderItemId As String, depth As PersistenceDepthEnum, mdb As GMDB) As AbstractOrderItem
            ' Matches only rows with OperationType 0. FirstOrDefault gives Nothing when nothing
            ' matches, and a match comes back with its sub items.
            Return LoadAll(mdb, "SELECT * FROM OrderItem WHERE PartnerCompanyCode=? AND PartnerCode=? AND Id=? AND OperationType=0",
                           partner.CompanyCode.Value, partner.Code.Value, orderItemId).FirstOrDefault()
        End Function

        ''' <summary>The item whose ticket carries the permission, or Nothing.</summary>
        Public Shared Function RetrieveFromPermission(partner As GPartner, permissionSerialNumber As String, operationType As EOperationType, depth As PersistenceDepthEnum, mdb As GMDB) As AbstractOrderItem
            ' Joins each item to its TicketItem rows by partner, order and item id. The caller's
            ' operation type narrows the match, and the first row found wins.
            Return LoadAll(mdb, "SELECT oi.* FROM OrderItem oi JOIN TicketItem ti ON ti.PartnerCompanyCode=oi.PartnerCompanyCode AND ti.PartnerCode=oi.PartnerCode AND ti.Order_Id=oi.Order_Id AND ti.OrderItem_Id=oi.Id " &
                           "WHERE oi.PartnerCompanyCode=? AND oi.PartnerCode=? AND ti.PermissionSerialNumber=? AND oi.OperationType=?",
                           partner.CompanyCode.Value, partner.Code.Value, permissionSerialNumber, CInt(operationType)).FirstOrDefault()
        End Function

        ''' <summary>
        ''' Builds each item from a row. For a main item it runs again for the rows whose Main_Id is
        ''' that item's Id. Those rows come back as sub items and do not recurse, so loading stops
        ''' at two levels.
        ''' </summary>
        Friend Shared Function LoadAll(mdb As GMDB, sql As String, ParamArray values() As Object) As List(Of AbstractOrderItem)
            Dim result As New List(Of AbstractOrderItem)
            For Each row In Query(mdb, sql, values)
                ' ItemType T gives a TicketOrderItem; any other value, empty included, gives an
                ' OrderItem.
                Dim item As AbstractOrderItem = If(Text(row, "ItemType") = "T", New TicketOrderItem, CType(New OrderItem, AbstractOrderItem))
                With item
                    .Id = Text(row, "Id")
                    .ProductId = Text(row, "ProductId")
                    .ContactId = Text(row, "ContactId")
                    .ConsumerCategoryId = Text(row, "ConsumerCategoryId")
                    .PriceCategoryId = Text(row, "PriceCategoryId")
                    .Quantity = CInt(Number(row, "Quantity"))
                    ' A NULL price becomes 0 instead of failing the conversion.
                    .TicketPrice = CDec(If(IsDBNull(row.rdoColumns("TicketPrice").Value), 0, row.rdoColumns("TicketPrice").Value))
                    .CurrencyCode = Text(row, "CurrencyCode")
                    .OrderType = CType(Number(row, "OrderType"), EOrderType)
                    .OperationType = CType(Number(row, "OperationType"), EOperationType)
                    ' An empty Main_Id marks a main item; any other value marks a sub item.
                    .IsSubItem = Text(row, "Main_Id") <> ""
                    ' The subclass reads its own columns from the same row before the sub items
                    ' load.
                    .Load(row, mdb)
                    If Not .IsSubItem Then
                        ' Ordered by Position, the index that Save gave each sub item, so the list
                        ' comes back in its saved order.
                        .OrderItems.AddRange(LoadAll(mdb, "SELECT * FROM OrderItem WHERE PartnerCompanyCode=? AND PartnerCode=? AND Order_Id=? AND Main_Id=? ORDER BY Position",
                                                     Text(row, "PartnerCompanyCode"), Text(row, "PartnerCode"), Text(row, "Order_Id"), .Id))
                    End If
                End With
                result.Add(item)
            Next
            Return result
        End Function

        ''' <summary>Reads what this kind of item adds to the row.</summary>
        Protected MustOverride Sub Load(row As GMDBResultSet, mdb As GMDB)

        ''' <summary>The columns of this kind of item besides the common ones, with their values.</summary>
        Protected MustOverride Function KindValues() As Dictionary(Of String, Object)

        ''' <summary>Stores what this kind of item holds besides its row.</summary>
        Protected Overridable Function SaveKind(partner As GPartner, orderId As String, mdb As GMDB) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Writes the row, then the attributes, then the subclass's extra data, then each sub item
        ''' with this Id as Main_Id and its list index as Position. Once a step gives False, AndAlso
        ''' and the If skip the later steps and False is returned.
        ''' </summary>
        Friend Function Save(partner As GPartner, orderId As String, mainId As String, position As Integer, mdb As GMDB) As Boolean
            ' If a kind column shares a name with a common one, the Dictionary.Add calls below
            ' throw.
            Dim v = KindValues()
            v.Add("Id", Id) : v.Add("Order_Id", orderId) : v.Add("PartnerCompanyCode", partner.CompanyCode.Value) : v.Add("PartnerCode", partner.Code.Value)
            v.Add("Main_Id", mainId) : v.Add("Position", position) : v.Add("OperationType", CInt(OperationType)) : v.Add("ProductId", ProductId)
            v.Add("ContactId", ContactId) : v.Add("ConsumerCategoryId", ConsumerCategoryId) : v.Add("PriceCategoryId", PriceCategoryId)
            v.Add("Quantity", Quantity) : v.Add("TicketPrice", TicketPrice) : v.Add("CurrencyCode", CurrencyCode) : v.Add("OrderType", CInt(OrderType))
            ' Keys and Values enumerate in matching order, so each column receives its own value.
            Dim ok = Insert(mdb, "OrderItem", String.Join(",", v.Keys), v.Values.ToArray())
            ok = ok AndAlso AbstractAttribute.SaveAll(Attributes, partner, orderId, Id, mdb) AndAlso SaveKind(partner, orderId, mdb)
            For subPosition = 0 To OrderItems.Count - 1
                ' For three sub items the positions are 0, 1 and 2. After a failure at 1, item 2
                ' is not saved.
                If ok Then ok = OrderItems(subPosition).Save(partner, orderId, Id, subPosition, mdb)
            Next
            Return ok
        End Function
    End Class
End Namespace

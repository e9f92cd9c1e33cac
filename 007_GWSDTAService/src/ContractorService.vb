Imports GDta
Imports GBasic
Imports GWSDTACommon
Imports System.Xml.Serialization
Imports System.IO
Imports GDta.GDTAPersist

''' <summary>
''' Abstract base: subclasses supply only the _Implementation hooks, while validation, mapping,
''' persistence and logging stay here; each public operation is Overridable, so a subclass can also
''' replace one as a whole.
''' </summary>
Public MustInherit Class ContractorService
	Implements IContractorService

	''' <summary>
	''' Held for subclasses; set once by the constructor.
	''' </summary>
	Protected ReadOnly _proxy As ApplicationProxy
	''' <summary>
	''' Reached only through the Session property; the database, logging, tracing and locking calls
	''' in this class go through it.
	''' </summary>
	Private _Session As Session


#Region "CancelItems"

	''' <summary>
	''' Cancels plain order items one by one. During a catalog publication the whole batch is
	''' refused by returning Nothing rather than an empty array, so callers must handle both. The
	''' result lists only rejections; an item whose lock could not be taken is logged as a warning
	''' and appears neither among the rejections nor in the success count.
	''' </summary>
	Public Overridable Function CancelItems(ItemIdentifiers() As ItemIdentifier) As CancelationError() Implements IContractorService.CancelItems

		Dim rejectedCancelations As New List(Of CancelationError)
		Dim successCounter As Integer = 0

		If Session.Database.IsPublicationRunning(Session.Catalog) Then
			Session.Logger.Trace(LogLevel.Warning, "Catalog is being published, cancelations are postponed")
			Return Nothing
		End If

		For Each itemIdentifier As ItemIdentifier In ItemIdentifiers
			' locked is set only after LockTransaction returns, so the Finally block never unlocks
			' an id that this loop did not lock, for instance when LockTransaction itself throws.
			Dim locked As Boolean = False
			Try
				Session.LockTransaction(itemIdentifier.OrderItemID)
				locked = True
				' The whole request array is traced against each item's id, so for a batch of
				' three the incoming trace is written three times.
				Session.Flow.TraceFromVendorFlow(itemIdentifier.OrderItemID, ItemIdentifiers)

				' CancelItem returns Nothing both on success and for sub items, and both are
				' counted as successes here.
				Dim errInfo As CancelationError = CancelItem(itemIdentifier)

				Session.Flow.TraceToVendorFlow(itemIdentifier.OrderItemID, errInfo)
				If IsNothing(errInfo) Then
					successCounter += 1
					Session.Logger.Trace(LogLevel.Verbose, String.Format("Cancellation done (reservation={0})", itemIdentifier.ReservationNumber))
				Else
					Session.Logger.Trace(LogLevel.Error, New MessageBuilder("Cancellation failed", errInfo.ItemId, errInfo.ErrorMessage))
					rejectedCancelations.Add(errInfo)
				End If
			Catch ex As LockException
				Session.Logger.Trace(LogLevel.Warning, ex.Message)
			Catch ex As Exception
				Session.Logger.TraceException(LogLevel.Error, ex)
				' Any other failure, including a PersistenceException thrown by
				' PersistCancelation, becomes a generic UndefinedError rejection for this item,
				' and the loop goes on with the next one.
				rejectedCancelations.Add(GetRejectedCancelation(itemIdentifier, GetErrorInfo(ErrorCodeEnum.UndefinedError)))
			Finally
				If locked Then
					Session.UnlockTransaction(itemIdentifier.OrderItemID)
				End If
			End Try
		Next itemIdentifier

		If successCounter > 0 Then
			Session.Logger.Trace(LogLevel.Info, New MessageBuilder("Cancellations done").AppendItemCount(successCounter).ToString)
		End If

		Return rejectedCancelations.ToArray
	End Function


	''' <summary>
	''' Validates and cancels one item, returning its rejection or Nothing. The checks run in this
	''' order: quantity range, existence for this partner, sub-item test, reservation number match,
	''' then remaining quantity. Only when all of them pass are the sub items cancelled and the
	''' result persisted. Example: booked 5, nothing cancelled yet, request 2. CancelOrderItem sets
	''' Quantity to 2, it is set back to 5 for the sub ratio, then to 2 again, so PersistCancelation
	''' writes the cancelled quantity.
	''' </summary>
	Private Function CancelItem(itemIdentifier As ItemIdentifier) As CancelationError

		Dim orderItem As GDTAPersist.OrderItem = Nothing
		Dim order As GDTAPersist.Order = Nothing
		Dim err As CancelationError = Nothing

		Dim errInfo As ErrorInformation = IsQuantityValid(itemIdentifier.Quantity)
		If Not IsNothing(errInfo) Then
			Return GetRejectedCancelation(itemIdentifier, errInfo)
		End If

		If Not GetOriginalData(itemIdentifier, order, orderItem) Then
			Return GetRejectedCancelation(itemIdentifier, GetErrorInfo(ErrorCodeEnum.NoItemFoundWithId, itemIdentifier.OrderItemID))
		End If

		' A sub item is not cancelled on its own: the request is accepted with no change, and such
		' an item is only cancelled through its main item.
		If orderItem.IsSubItem Then
			Return Nothing
		End If

		' The id alone is not enough: the stored reservation number must match the given one,
		' otherwise the item is reported as not found by reservation.
		If orderItem.ReservationNumber <> itemIdentifier.ReservationNumber Then
			Return GetRejectedCancelation(itemIdentifier, GetErrorInfo(ErrorCodeEnum.NoItemFoundWithReservationId, itemIdentifier.ReservationNumber))
		End If

		Dim bookedQuantity As Integer = orderItem.Quantity
		If Not CancelOrderItem(orderItem, itemIdentifier.Quantity, err) Then
			Return err
		End If

		' Sub quantities are totals over the booked main quantity, so the ratio is taken from it.
		orderItem.Quantity = bookedQuantity
		' Rejections returned by CancelSubItems are logged there and not passed back, so a failed
		' sub item does not stop the main cancelation.
		CancelSubItems(orderItem, itemIdentifier.Quantity)
		orderItem.Quantity = itemIdentifier.Quantity

		PersistCancelation(order, orderItem)

		Return Nothing
	End Function


	''' <summary>
	''' Checks and applies a quantity cancelation on the in-memory item only; nothing is stored
	''' here. On success the item's Quantity is replaced by the quantity being cancelled, which is
	''' what UpdateOriginalCancelationData later writes. On failure err is filled, False is returned
	''' and the item is left untouched.
	''' </summary>
	Private Function CancelOrderItem(orderItem As GDTAPersist.OrderItem, canceledQuantity As Integer, ByRef err As CancelationError) As Boolean

		' order item is already cancelled
		If orderItem.IsCanceled Then
			err = GetRejectedCancelation(orderItem, GetErrorInfo(ErrorCodeEnum.OrderItemAlreadyCancelled))
			Return False
		End If

		' validate the order item can handle the cancelation
		If canceledQuantity > orderItem.Quantity - orderItem.CanceledQuantity Then
			err = GetRejectedCancelation(orderItem, GetErrorInfo(ErrorCodeEnum.CanceledQuantityTooHigh))
			Return False
		End If

		'Cancel the item
		orderItem.Quantity = canceledQuantity

		Return True
	End Function


	''' <summary>
	''' Loads the item for the session partner and then its order for the session catalog. It
	''' returns False if either is missing or if the item is not a plain OrderItem, since TryCast
	''' yields Nothing for other types. The deep-loaded order is what PersistCancelation later
	''' clones.
	''' </summary>
	Private Function GetOriginalData(itemIdentifier As ItemIdentifier, ByRef order As GDTAPersist.Order, ByRef orderItem As GDTAPersist.OrderItem) As Boolean
		'get the order item from the database
		orderItem = TryCast(Session.Database.RetrieveOrderItem(Session.Partner, itemIdentifier.OrderItemID, PersistenceDepthEnum.Shallow), GDTAPersist.OrderItem) : If IsNothing(orderItem) Then Return False

		'get the order from the database
		order = Session.Database.RetrieveOrderOfItem(Session.Catalog, orderItem, PersistenceDepthEnum.Deep) : If IsNothing(order) Then Return False

		Return True
	End Function


	''' <summary>
	''' The three overloads build the same rejection from whichever object is at hand; each supplies
	''' the id and reservation number that are reported back to the caller.
	''' </summary>
	Private Function GetRejectedCancelation(orderItem As GDTAPersist.OrderItem, errInfo As ErrorInformation) As CancelationError
		Return New CancelationError(orderItem.Id, orderItem.ReservationNumber, errInfo)
	End Function


	Private Function GetRejectedCancelation(ticketItem As GDTAPersist.TicketItem, errInfo As ErrorInformation) As CancelationError
		Return New CancelationError(ticketItem.Id, ticketItem.ReservationNumber, errInfo)
	End Function


	Private Function GetRejectedCancelation(itemIdentifier As ItemIdentifier, errInfo As ErrorInformation) As CancelationError
		Return New CancelationError(itemIdentifier.OrderItemID, itemIdentifier.ReservationNumber, errInfo)
	End Function

#End Region


#Region "CancelTicketItems"

	''' <summary>
	''' Ticket counterpart of CancelItems: each element names one ticket order item and the tickets
	''' in it to cancel. One element can yield several rejections, one per ticket, so errors are
	''' appended with AddRange. As in CancelItems, a running publication makes the call return
	''' Nothing, and lock failures are only logged.
	''' </summary>
	Public Overridable Function CancelTicketItems(TicketItemIdentifiers() As TicketItemIdentifier) As CancelationError() Implements IContractorService.CancelTicketItems

		Dim rejectedCancelations As New List(Of CancelationError)
		Dim successCounter As Integer = 0

		If Session.Database.IsPublicationRunning(Session.Catalog) Then
			Session.Logger.Trace(LogLevel.Warning, "Catalog is being published, cancelations are postponed")
			Return Nothing
		End If

		For Each ticketItemIdentifier As TicketItemIdentifier In TicketItemIdentifiers
			Dim locked As Boolean = False
			Try
				Session.LockTransaction(ticketItemIdentifier.TicketOrderItemID)
				locked = True
				Session.Flow.TraceFromVendorFlow(ticketItemIdentifier.TicketOrderItemID, TicketItemIdentifiers)

				Dim errInfo() As CancelationError = CancelTicketItemIdentifier(ticketItemIdentifier)

				Session.Flow.TraceToVendorFlow(ticketItemIdentifier.TicketOrderItemID, errInfo)
				' Nothing and an empty array both count as success. Nothing is returned for sub
				' items and for items with no ticket left to cancel.
				If IsNothing(errInfo) OrElse errInfo.Length = 0 Then
					successCounter += 1
					' The per-ticket verbose lines are built only when that level is enabled, and
					' the requested TicketItems list may be Nothing.
					If Session.Logger.IsValidLevel(LogLevel.Verbose) AndAlso Not IsNothing(ticketItemIdentifier.TicketItems) Then
						For Each ticketIdentifier As TicketIdentifier In ticketItemIdentifier.TicketItems
							Session.Logger.Trace(LogLevel.Verbose, String.Format("Cancellation done (reservation={0})", ticketIdentifier.ReservationNumber))
						Next ticketIdentifier
					End If
				Else
					rejectedCancelations.AddRange(errInfo)
					For Each err As CancelationError In errInfo
						Session.Logger.Trace(LogLevel.Error, New MessageBuilder("Cancellation failed", err.ItemId, err.ErrorMessage))
					Next err
				End If
			Catch ex As LockException
				Session.Logger.Trace(LogLevel.Warning, ex.Message)
			Catch ex As Exception
				Session.Logger.TraceException(LogLevel.Error, ex)
				' On an unexpected failure every requested ticket of this element is rejected with
				' UndefinedError, whether or not part of the element had already been processed.
				rejectedCancelations.AddRange(GetRejectedCancelations(ticketItemIdentifier, GetErrorInfo(ErrorCodeEnum.UndefinedError)))
			Finally
				If locked Then
					Session.UnlockTransaction(ticketItemIdentifier.TicketOrderItemID)
				End If
			End Try

		Next ticketItemIdentifier

		If successCounter > 0 Then
			Session.Logger.Trace(LogLevel.Info, New MessageBuilder("Cancellations done").AppendItemCount(successCounter).ToString)
		End If

		Return rejectedCancelations.ToArray
	End Function


	''' <summary>
	''' Cancels the requested tickets of one ticket order item and returns one rejection per ticket
	''' that could not be cancelled. GetOriginalData trims the loaded item to the requested tickets
	''' not yet cancelled, and CancelTicketOrderItem sends the cancelable ones to the hook.
	''' CancelSubItems then cancels proportional sub items. Finally the rejected tickets are removed
	''' and the rest are persisted as cancelled.
	''' </summary>
	Private Function CancelTicketItemIdentifier(ticketItemIdentifier As TicketItemIdentifier) As CancelationError()

		Dim errInfo As New List(Of CancelationError)
		Dim originalOrderItem As GDTAPersist.TicketOrderItem = Nothing
		Dim originalOrder As GDTAPersist.Order = Nothing

		If Not GetOriginalData(ticketItemIdentifier, originalOrder, originalOrderItem) Then
			Return GetRejectedCancelations(ticketItemIdentifier, GetErrorInfo(ErrorCodeEnum.NoItemFoundWithId, ticketItemIdentifier.TicketOrderItemID))
		End If

		If originalOrderItem.IsSubItem Then
			Return Nothing
		End If

		' After trimming, an empty list means every requested ticket was already cancelled or
		' unknown; this counts as success and nothing is stored.
		If originalOrderItem.TicketItems.Count = 0 Then
			Session.Logger.Trace(LogLevel.Warning, New MessageBuilder("TicketItems are already canceled", originalOrderItem.Id))
			Return Nothing
		End If

		errInfo.AddRange(CancelTicketOrderItem(originalOrderItem))

		' The sub quantity uses the number of requested tickets, including those the trimming
		' dropped, together with the item's booked Quantity, which GetOriginalData leaves
		' unchanged.
		CancelSubItems(originalOrderItem, ticketItemIdentifier.TicketItems.Length)

		' Persists only if at least one ticket survived. Example: 3 tickets left and 1 rejected as
		' already produced gives 1 < 3, so the produced ticket is removed and the other 2 are
		' stored as cancelled; with all 3 rejected nothing is persisted.
		If errInfo.Count < originalOrderItem.TicketItems.Count Then
			' Create copy of original ticketOrderItem containing only valid cancelations
			Dim errItems As New Dictionary(Of String, CancelationError)
			For Each err As CancelationError In errInfo
				errItems.Add(err.ItemId, err)
			Next err
			' Some tickets were skipped by CancelTicketOrderItem without a rejection, such as
			' bookings without identification or without an external reservation number. They are
			' not in errItems, so they stay in the list and are stored as cancelled without any
			' hook call.
			For Each ti As GDTAPersist.TicketItem In originalOrderItem.TicketItems.ToArray
				If errItems.ContainsKey(ti.Id) Then
					originalOrderItem.TicketItems.Remove(ti)
				End If
			Next ti

			PersistCancelation(originalOrder, originalOrderItem)
		End If

		Return errInfo.ToArray
	End Function


	''' <summary>
	''' Sorts the tickets of the given item: already cancelled ones are only logged and produced
	''' ones are rejected. Those booked without identification, without an external reservation
	''' number or without a successful flag are skipped silently. The rest are placed in a clone
	''' whose list holds only them, and the clone is passed to CancelTicketOrderItem_Implementation.
	''' The result is an array, never Nothing, and may be empty.
	''' </summary>
	Private Function CancelTicketOrderItem(originalTicketOrderItem As GDTAPersist.TicketOrderItem) As CancelationError()

		Dim ticketOrderItemCopy As GDTAPersist.TicketOrderItem = DirectCast(originalTicketOrderItem.Clone, GDTAPersist.TicketOrderItem)
		Dim rejectedCancelations As New List(Of CancelationError)
		Dim canceledItems As New Dictionary(Of String, GDTAPersist.TicketItem)
		ticketOrderItemCopy.TicketItems.Clear()

		'Exclude item that should not be canceled and add alert if needed
		For Each ticketItem As GDTAPersist.TicketItem In originalTicketOrderItem.TicketItems
			If ticketItem.IsCanceled Then
				Session.Logger.Trace(LogLevel.Warning, New MessageBuilder("TicketItem is already canceled", ticketItem.Id))
			ElseIf ticketItem.IntegrationStatus = EIntegrationStatus.Produced Then
				rejectedCancelations.Add(GetRejectedCancelation(ticketItem, GetErrorInfo(ErrorCodeEnum.TicketItemAlreadyProduced)))
				Session.Logger.Trace(LogLevel.Warning, New MessageBuilder("TicketItem is already produced (Gescom)", ticketItem.Id))
			ElseIf ticketItem.IsBookingWithoutIdentification OrElse String.IsNullOrEmpty(ticketItem.ACReservationNumber) OrElse Not ticketItem.SuccessfulFlag Then
				'Nothing to do
			Else
				ticketOrderItemCopy.TicketItems.Add(ticketItem)
				canceledItems.Add(ticketItem.Id, ticketItem)
			End If
		Next ticketItem

		' With nothing cancelable the hook is not called, and only the produced-ticket rejections
		' are returned.
		If ticketOrderItemCopy.TicketItems.Count = 0 Then
			Return rejectedCancelations.ToArray
		End If

		'Cancel item
		Dim cancelations() As CancelationError = CancelTicketOrderItem_Implementation(ticketOrderItemCopy.Id, ticketOrderItemCopy)

		' The hook's errors are kept only for tickets that were actually sent. Each is rebuilt
		' with the local ticket id and reservation number so that callers can match it by ItemId,
		' and errors for any other id are dropped.
		If Not cancelations Is Nothing Then
			For Each err As CancelationError In cancelations
				If canceledItems.ContainsKey(err.ItemId) Then
					Dim ticketItem As GDTAPersist.TicketItem = canceledItems(err.ItemId)
					rejectedCancelations.Add(New CancelationError(ticketItem.Id, ticketItem.ReservationNumber, err.ErrorCode, err.ErrorMessage))
					ticketItem = Nothing
				End If
			Next err
		End If

		Return rejectedCancelations.ToArray
	End Function


	''' <summary>
	''' Loads the ticket order item and its order like the plain overload, then trims the loaded
	''' item's ticket list in place to the tickets that were requested and are not cancelled yet.
	''' Requested ids unknown to the stored item are ignored. A request naming the same ticket twice
	''' makes Dictionary.Add throw, and that exception reaches the caller's generic handler.
	''' </summary>
	Private Function GetOriginalData(ticketItemIdentifier As TicketItemIdentifier, ByRef order As GDTAPersist.Order, ByRef ticketOrderItem As GDTAPersist.TicketOrderItem) As Boolean
		'get the order item from the database
		ticketOrderItem = TryCast(Session.Database.RetrieveOrderItem(Session.Partner, ticketItemIdentifier.TicketOrderItemID, PersistenceDepthEnum.Shallow), GDTAPersist.TicketOrderItem) : If IsNothing(ticketOrderItem) Then Return False

		'get the order from the database
		order = Session.Database.RetrieveOrderOfItem(Session.Catalog, ticketOrderItem, PersistenceDepthEnum.Deep) : If IsNothing(order) Then Return False

		'Exclude not recognized ticketItems
		Dim identifiers As New Dictionary(Of String, TicketIdentifier)
		For Each ti As TicketIdentifier In ticketItemIdentifier.TicketItems
			identifiers.Add(ti.TicketItemID, ti)
		Next ti

		'Exclude already canceled items
		Dim itemsToCancel As New List(Of GDTAPersist.TicketItem)
		For Each ti As GDTAPersist.TicketItem In ticketOrderItem.TicketItems
			If Not ti.IsCanceled AndAlso identifiers.ContainsKey(ti.Id) Then
				itemsToCancel.Add(ti)
			End If
		Next ti

		ticketOrderItem.TicketItems.Clear()
		ticketOrderItem.TicketItems.AddRange(itemsToCancel)

		Return True
	End Function


	''' <summary>
	''' Builds one rejection per requested ticket, all carrying the same error, for failures that
	''' concern the whole element.
	''' </summary>
	Private Function GetRejectedCancelations(ticketItemIdentifier As TicketItemIdentifier, errInfo As ErrorInformation) As CancelationError()

		Dim rejectedCancelations As New List(Of CancelationError)
		For Each ti As TicketIdentifier In ticketItemIdentifier.TicketItems
			rejectedCancelations.Add(New CancelationError(ti.TicketItemID, ti.ReservationNumber, errInfo))
		Next ti

		Return rejectedCancelations.ToArray
	End Function

#End Region


#Region "CancelSubItems"

	''' <summary>
	''' Cancels the sub items of a main item in proportion to the cancelled main quantity, working
	''' on the in-memory objects that PersistCancelation later stores. Plain sub items go through
	''' CancelOrderItem. For ticket sub items the first uncancelled tickets are picked and sent
	''' through CancelTicketOrderItem, and their list is reduced to the accepted ones. Other sub
	''' item types are left as they are, and all rejections are logged and returned.
	''' </summary>
	Private Function CancelSubItems(mainItem As AbstractOrderItem, canceledQuantity As Integer) As CancelationError()

		Dim rejectedCancelations As New List(Of CancelationError)
		For Each subItem As AbstractOrderItem In mainItem.OrderItems
			' The main item's Quantity is its booked quantity here, so the ratio is sub quantity
			' over that count. CInt rounds the Double to the nearest even integer: a ratio of 2.5
			' becomes 2, and 3.5 becomes 4.
			Dim canceledSubItemQuantity As Integer = canceledQuantity * CInt(subItem.Quantity / mainItem.Quantity)

			' Example: booking stores a sub quantity of 3 under a main quantity of 2 as 6, so
			' cancelling 1 main unit gives 1 * CInt(6 / 2) = 3 sub units.
			If TypeOf subItem Is GDTAPersist.OrderItem Then

				'OrderItem
				Dim orderItem As GDTAPersist.OrderItem = subItem
				Dim err As CancelationError = Nothing
				' On success the sub item's Quantity becomes the cancelled sub quantity, which
				' UpdateOriginalCancelationData writes; a rejected sub item keeps its Quantity.
				If Not CancelOrderItem(orderItem, canceledSubItemQuantity, err) Then
					rejectedCancelations.Add(err)
				End If

			ElseIf TypeOf subItem Is GDTAPersist.TicketOrderItem Then

				'TicketOrderItem
				Dim ticketOrderItemCopy As GDTAPersist.TicketOrderItem = DirectCast(subItem.Clone, GDTAPersist.TicketOrderItem)
				Dim ticketItemCopies As New List(Of GDTAPersist.TicketItem)

				'Exclude already canceled ticket items
				For Each ticketItem As GDTAPersist.TicketItem In ticketOrderItemCopy.TicketItems
					' Tickets are taken in list order, skipping cancelled ones, and picking stops
					' once the computed count is reached.
					If Not ticketItem.IsCanceled Then
						ticketItemCopies.Add(ticketItem)
						If ticketItemCopies.Count = canceledSubItemQuantity Then
							Exit For
						End If
					End If
				Next ticketItem

				' The clone is reduced to the picked tickets and handed to
				' CancelTicketOrderItem. The sub item's own list is then reduced to the picked
				' tickets that were not rejected.
				ticketOrderItemCopy.TicketItems.Clear()
				ticketOrderItemCopy.TicketItems.AddRange(ticketItemCopies)

				' A shortfall is only logged: with 4 expected and 3 uncancelled tickets found,
				' those 3 are cancelled and no rejection is added.
				If ticketItemCopies.Count < canceledSubItemQuantity Then
					Session.Logger.Trace(LogLevel.Warning, New MessageBuilder("Not enough cancelable additionnal ticket items can be found", String.Format("value={0}", ticketItemCopies.Count), String.Format("expected={0}", canceledSubItemQuantity)))
				End If

				Dim subRejections() As CancelationError = CancelTicketOrderItem(ticketOrderItemCopy)
				rejectedCancelations.AddRange(subRejections)

				' subRejections comes from CancelTicketOrderItem, which always returns an array,
				' so Any needs no test for Nothing.
				With DirectCast(subItem, GDTAPersist.TicketOrderItem).TicketItems
					.Clear()
					For Each ticketItem As GDTAPersist.TicketItem In ticketItemCopies
						If Not subRejections.Any(Function(x) x.ItemId = ticketItem.Id) Then
							.Add(ticketItem)
						End If
					Next ticketItem
				End With
			End If
		Next subItem

		For Each rejectedCancelation As CancelationError In rejectedCancelations
			Session.Logger.Trace(LogLevel.Warning, New MessageBuilder("Cancellation of sub item failed", rejectedCancelation.ItemId, rejectedCancelation.ErrorMessage))
		Next rejectedCancelation

		Return rejectedCancelations.ToArray
	End Function

#End Region


#Region "PersistCancelation"

	''' <summary>
	''' Stores a cancelation in one database transaction. First a new order is cloned from the
	''' original with a fresh Guid id, CanceledId pointing at the original, the current time and a
	''' single cancelation item carrying code OK. Then the cancelation data of the main item and of
	''' each sub item is written, in that order. The first failing step stops the rest,
	''' EndTransaction gets False and a PersistenceException is thrown, which the public cancel
	''' methods report as UndefinedError.
	''' </summary>
	Private Sub PersistCancelation(originalOrder As GDTAPersist.Order, originalOrderItem As AbstractOrderItem)

		Dim success As Boolean = True
		Dim watch As Stopwatch = Stopwatch.StartNew

		Session.Database.BeginTransaction()

		'Create cancellation order
		Dim cancellationOrder As GDTAPersist.Order = originalOrder.Clone
		Dim errInfo As ErrorInformation = GetErrorInfo(ErrorCodeEnum.OK)
		With cancellationOrder
			.Id = Guid.NewGuid.ToString()
			.CanceledId = originalOrder.Id
			.Date = Now
			.OrderItems.Clear()
			' The cancelation item is derived from the main item after the in-memory cancel steps,
			' so it reflects the cancelled quantity or the reduced ticket list.
			.OrderItems.Add(originalOrderItem.CreateCancelationItem(errInfo.ErrorCode, errInfo.ErrorMessage))
		End With

		success = Session.Database.AddNewOrder(Session.Partner, Session.Catalog, cancellationOrder, False)

		'Store cancellation of first level item
		If success Then
			' Sub items are updated afterwards from the in-memory state left by CancelSubItems.
			success = UpdateOriginalCancelationData(originalOrderItem)
		End If

		'Store cancelation of child items
		If success Then
			For Each subItem As AbstractOrderItem In originalOrderItem.OrderItems
				success = UpdateOriginalCancelationData(subItem)
				If Not success Then Exit For
			Next subItem
		End If

		Session.Database.EndTransaction(success)
		If Not success Then
			Throw New PersistenceException(GB.Error)
		End If

		Session.Logger.Trace(LogLevel.Verbose, New MessageBuilder("Data stored").AppendElapsed(watch))
	End Sub


	''' <summary>
	''' Writes cancelation data for one item. For a plain item it writes its current Quantity, which
	''' at this point holds the cancelled quantity; for a ticket item it writes each ticket still in
	''' its list. Any other type writes nothing and reports success. False is returned at the first
	''' failing write so the caller can end the transaction unsuccessfully.
	''' </summary>
	Private Function UpdateOriginalCancelationData(originalOrderItem As AbstractOrderItem) As Boolean

		'OrderItem
		If TypeOf originalOrderItem Is GDTAPersist.OrderItem Then
			Dim orderItem As GDTAPersist.OrderItem = originalOrderItem
			If Not Session.Database.UpdateOrderItemCancelationData(Session.Partner, orderItem.Id, orderItem.Quantity, False) Then
				Return False
			End If
			orderItem = Nothing
		End If

		'TicketOrderItem
		If TypeOf originalOrderItem Is GDTAPersist.TicketOrderItem Then
			For Each ticketItem As GDTAPersist.TicketItem In DirectCast(originalOrderItem, GDTAPersist.TicketOrderItem).TicketItems
				If Not Session.Database.UpdateTicketItemCancelationData(Session.Partner, ticketItem.Id, False) Then
					Return False
				End If
			Next ticketItem
		End If

		Return True
	End Function

#End Region


#Region "GetPermissions"

	''' <summary>
	''' The serial number doubles as the request id, both for tracing and for the hook. A Nothing
	''' result is logged as not found and returned unchanged.
	''' </summary>
	Public Overridable Function GetPermission(permissionSerialNumber As String) As GWSDTACommon.Permission Implements IContractorService.GetPermission

		Session.Flow.TraceFromVendorFlow(permissionSerialNumber, permissionSerialNumber)
		Dim permission As GWSDTACommon.Permission = GetPermission_Implementation(permissionSerialNumber, permissionSerialNumber)
		Session.Flow.TraceToVendorFlow(permissionSerialNumber, permission)

		If IsNothing(permission) Then
			Session.Logger.Trace(LogLevel.Info, New MessageBuilder("No permission found", permissionSerialNumber))
		Else
			Session.Logger.Trace(LogLevel.Info, New MessageBuilder("Permission sent", permissionSerialNumber))
		End If
		Return permission
	End Function

	''' <summary>
	''' A fresh Guid serves as the request id that links the incoming and outgoing trace entries.
	''' Nothing and an empty array are both logged as no permission found and passed through exactly
	''' as the hook returned them.
	''' </summary>
	Public Overridable Function GetPermissions(Identification As GWSDTACommon.Identification, StartDate As Date, StartDateSpecified As Boolean, EndDate As Date, EndDateSpecified As Boolean, OnlyValidOnes As Boolean) As GWSDTACommon.Permission() Implements IContractorService.GetPermissions

		Dim requestId As String = Guid.NewGuid.ToString
		Session.Flow.TraceFromVendorFlow(requestId, Identification)

		Dim permissions() As GWSDTACommon.Permission = GetPermissions_Implementation(requestId, Identification, StartDate, StartDateSpecified, EndDate, EndDateSpecified, OnlyValidOnes)

		Session.Flow.TraceToVendorFlow(requestId, permissions)

		If permissions Is Nothing OrElse permissions.Length = 0 Then
			Session.Logger.Trace(LogLevel.Info, String.Format("No permission found (identification={0})", Identification))
		Else
			If Session.Logger.IsValidLevel(LogLevel.Verbose) Then
				For Each permission As GWSDTACommon.Permission In permissions
					Session.Logger.Trace(LogLevel.Verbose, String.Format("Permission found (id={0})", permission))
				Next permission
			End If
			Session.Logger.Trace(LogLevel.Info, New MessageBuilder("Permissions sent",
			  String.Format("identification={0}", Identification)).AppendItemCount(permissions.Length))
		End If
		Return permissions
	End Function

#End Region


#Region "Identifications"

#Region "Unblock"

	''' <summary>
	''' Delegates to the hook and derives the success count as requested minus returned errors,
	''' which assumes at most one error per identification; for example, 5 requested and 2 errors
	''' give 3. The hook must return an array, not Nothing, since its Length is read. Verbose
	''' logging matches errors to inputs by the identification's ToString text.
	''' </summary>
	Public Overridable Function UnblockIdentifications(Identifications() As Identification) As IdentificationError() Implements IContractorService.UnblockIdentifications

		Dim requestId As String = Guid.NewGuid.ToString
		Session.Flow.TraceFromVendorFlow(requestId, Identifications)

		Dim identificationErrors() As IdentificationError = UnblockIdentifications_Implementation(requestId, Identifications)
		Dim successCounter As Integer = Identifications.Length - identificationErrors.Length

		Session.Flow.TraceToVendorFlow(requestId, identificationErrors)

		If identificationErrors.Length > 0 Then
			Session.Flow.TraceToVendorFlow(requestId, identificationErrors)
			For Each errInfo As IdentificationError In identificationErrors
				Session.Logger.Trace(LogLevel.Error, New MessageBuilder("Unblocking failed", errInfo.Identification.ToString, errInfo.ErrorMessage))
			Next errInfo
		End If

		If Session.Logger.IsValidLevel(LogLevel.Verbose) Then
			For Each identification As Identification In Identifications
				If Not identificationErrors.Any(Function(x) x.Identification.ToString = identification.ToString) Then
					Session.Logger.Trace(LogLevel.Verbose, New MessageBuilder("Identification unblocked", identification.ToString))
				End If
			Next identification
		End If

		If successCounter > 0 Then
			Session.Logger.Trace(LogLevel.Info, New MessageBuilder("Unblocking done").AppendItemCount(successCounter).ToString)
		End If

		Return identificationErrors
	End Function

#End Region


#Region "Block"

	''' <summary>
	''' Same flow as UnblockIdentifications, applied to block call items; success is detected by
	''' matching each item's Identification by its ToString text.
	''' </summary>
	Public Overridable Function BlockIdentifications(BlockIdentificationCallItems() As BlockIdentificationCallItem) As IdentificationError() Implements IContractorService.BlockIdentifications

		Dim requestId As String = Guid.NewGuid.ToString
		Session.Flow.TraceFromVendorFlow(requestId, BlockIdentificationCallItems)

		Dim identificationErrors() As IdentificationError = BlockIdentifications_Implementation(requestId, BlockIdentificationCallItems)
		Dim successCounter As Integer = BlockIdentificationCallItems.Length - identificationErrors.Length

		Session.Flow.TraceToVendorFlow(requestId, identificationErrors)

		If identificationErrors.Length > 0 Then
			Session.Flow.TraceToVendorFlow(requestId, identificationErrors)
			For Each errInfo As IdentificationError In identificationErrors
				Session.Logger.Trace(LogLevel.Error, New MessageBuilder("Blocking failed", errInfo.Identification.ToString, errInfo.ErrorMessage))
			Next errInfo
		End If

		If Session.Logger.IsValidLevel(LogLevel.Verbose) Then
			For Each callItem As BlockIdentificationCallItem In BlockIdentificationCallItems
				If Not identificationErrors.Any(Function(x) x.Identification.ToString = callItem.Identification.ToString) Then
					Session.Logger.Trace(LogLevel.Verbose, New MessageBuilder("Identification blocked", callItem.Identification.ToString))
				End If
			Next callItem
		End If

		If successCounter > 0 Then
			Session.Logger.Trace(LogLevel.Info, New MessageBuilder("Blocking done").AppendItemCount(successCounter).ToString)
		End If

		Return identificationErrors
	End Function

#End Region

#End Region


#Region "Permissions"

#Region "ConsumptionStatus"

	''' <summary>
	''' Returns one status per requested ticket. Tickets unknown to the database are Blocked, and
	''' tickets whose stored reservation id differs are Invalidated without asking the hook; an
	''' empty stored reservation id skips that check. Tickets with their own external reservation
	''' are checked under their own id. Partly produced tickets whose main identifier has one are
	''' checked under the main identifier's id. All others get a status from
	''' GetNotControlledConsumptionStatus. The hook is called once with the distinct identifiers.
	''' </summary>
	Public Overridable Function CheckOrderConsumptionStatus(ConsumptionIdentifierList() As GWSDTACommon.ConsumptionIdentifier) As ConsumptionItem() Implements IContractorService.CheckOrderConsumptionStatus

		Dim items As New List(Of ConsumptionItem)
		Dim requestId As String = Guid.NewGuid.ToString
		Dim identifiers As New Dictionary(Of String, GDTAPersist.ConsumptionIdentifier)
		Dim orderedIdentifiers As New List(Of GDTAPersist.ConsumptionIdentifier)
		' Maps each checked ticket id to the id whose status it takes: itself, or its main
		' identifier's ticket id. Example: ticket A with its own reservation maps A to A, and
		' partly produced B under main M maps B to M, so the hook receives A and M, and B reports
		' M's permission.
		Dim dicoTicketItemIdentifierTicketItemId As New Dictionary(Of String, String)

		Session.Flow.TraceFromVendorFlow(requestId, ConsumptionIdentifierList)

		For Each consumptionIdentifier As GWSDTACommon.ConsumptionIdentifier In ConsumptionIdentifierList
			Dim identifier As GDTAPersist.ConsumptionIdentifier = Session.Database.RetrieveConsumptionIdentifier(Session.Partner, consumptionIdentifier.TicketItemId)
			If IsNothing(identifier) Then
				Session.Logger.Trace(LogLevel.Warning, New MessageBuilder(GetErrorInfo(ErrorCodeEnum.NoItemFoundWithId).ErrorMessage, consumptionIdentifier.TicketItemId))
				items.Add(New ConsumptionItem(consumptionIdentifier.TicketItemId, consumptionIdentifier.ReservationId, PermissionStatusEnum.Blocked))
			Else
				If String.IsNullOrEmpty(identifier.ReservationId) Then
					Session.Logger.Trace(LogLevel.Info, New MessageBuilder("Stored ReservationId is empty, value check is skipped", "GSEV-6792"))
				ElseIf identifier.ReservationId <> consumptionIdentifier.ReservationId Then
					Session.Logger.Trace(LogLevel.Warning, New MessageBuilder(GetErrorInfo(ErrorCodeEnum.NoItemFoundWithReservationId).ErrorMessage, consumptionIdentifier.ReservationId))
					items.Add(New ConsumptionItem(consumptionIdentifier.TicketItemId, consumptionIdentifier.ReservationId, PermissionStatusEnum.Invalidated))
					Continue For
				End If

				With identifier
					If Not String.IsNullOrEmpty(.ACReservationId) Then
						dicoTicketItemIdentifierTicketItemId.Item(.TicketItemId) = .TicketItemId
						' Keying by ticket id keeps the hook input distinct when several tickets
						' share one main identifier, while orderedIdentifiers keeps every checked
						' ticket in request order for building the answer.
						identifiers(identifier.TicketItemId) = identifier
						orderedIdentifiers.Add(identifier)
					ElseIf .IntegrationStatus = EIntegrationStatus.PartlyProduced AndAlso Not IsNothing(.MainIdentifier) AndAlso Not String.IsNullOrEmpty(.MainIdentifier.ACReservationId) Then
						dicoTicketItemIdentifierTicketItemId.Item(.TicketItemId) = .MainIdentifier.TicketItemId
						identifiers(.MainIdentifier.TicketItemId) = .MainIdentifier
						orderedIdentifiers.Add(identifier)
					Else
						items.Add(GetNotControlledConsumptionStatus(identifier))
					End If
				End With
			End If
		Next consumptionIdentifier

		'Check consumption status
		If identifiers.Count > 0 Then
			' The hook gets each distinct identifier once. Its answers are indexed by
			' TicketItemId, a later duplicate replacing an earlier one, and Nothing is accepted as
			' no answers.
			Dim identifs As New List(Of GDTAPersist.ConsumptionIdentifier)(identifiers.Values)
			Dim statuses() As ConsumptionItem = CheckIdentifiersConsumptionStatus_Implementation(requestId, identifs)
			Dim dico As New Dictionary(Of String, ConsumptionItem)
			If Not statuses Is Nothing Then
				For Each status As ConsumptionItem In statuses
					dico(status.TicketItemId) = status
				Next status
			End If
			' Results for checked tickets are appended after those already decided, so the output
			' is not in request order. A checked ticket the hook did not answer is reported as
			' Blocked with a warning. When the stored reservation id is empty, the ticket id is
			' sent back in its place.
			For Each identifier As GDTAPersist.ConsumptionIdentifier In orderedIdentifiers
				Dim reservationId As String = identifier.ReservationId
				If String.IsNullOrEmpty(reservationId) Then reservationId = identifier.TicketItemId
				If dico.ContainsKey(dicoTicketItemIdentifierTicketItemId(identifier.TicketItemId)) Then
					items.Add(New ConsumptionItem(identifier.TicketItemId, reservationId, dico(dicoTicketItemIdentifierTicketItemId(identifier.TicketItemId)).Permission))
				Else
					Session.Logger.Trace(LogLevel.Warning, New MessageBuilder(GetErrorInfo(ErrorCodeEnum.TicketConsumptionNotFound).ErrorMessage, dicoTicketItemIdentifierTicketItemId(identifier.TicketItemId)))
					items.Add(New ConsumptionItem(identifier.TicketItemId, reservationId, PermissionStatusEnum.Blocked))
				End If
				identifier = Nothing
			Next identifier
		End If

		If Session.Logger.IsValidLevel(LogLevel.Verbose) Then
			For Each consumptionIdentifier As GWSDTACommon.ConsumptionIdentifier In ConsumptionIdentifierList
				' Verbose lines pair request and result by reservation id and take the first
				' match, so tickets sharing a reservation id show the same status.
				Dim item As ConsumptionItem = items.FirstOrDefault(Function(x) x.ReservationId = consumptionIdentifier.ReservationId)
				If Not IsNothing(item) Then
					Session.Logger.Trace(LogLevel.Verbose, String.Format("Status retrieved (permission={0}, value={1})", consumptionIdentifier.PermissionSerialNumber, item.Permission))
				End If
			Next consumptionIdentifier
		End If

		Session.Flow.TraceToVendorFlow(requestId, items)
		Session.Logger.Trace(LogLevel.Info, New MessageBuilder("Status sent").AppendItemCount(items.Count).ToString)
		Return items.ToArray
	End Function


	''' <summary>
	''' Status for tickets that have no external reservation to check: Booked and PartlyProduced
	''' give Blocked, while Produced and every other status give Invalidated.
	''' </summary>
	Private Function GetNotControlledConsumptionStatus(identifier As GDTAPersist.ConsumptionIdentifier) As ConsumptionItem

		With identifier
			Select Case .IntegrationStatus
				Case EIntegrationStatus.Booked
					Return New ConsumptionItem(.TicketItemId, .ReservationId, PermissionStatusEnum.Blocked)
				Case EIntegrationStatus.Produced
					Return New ConsumptionItem(.TicketItemId, .ReservationId, PermissionStatusEnum.Invalidated)
				Case EIntegrationStatus.PartlyProduced
					Return New ConsumptionItem(.TicketItemId, .ReservationId, PermissionStatusEnum.Blocked)
				Case Else
					Return New ConsumptionItem(.TicketItemId, .ReservationId, PermissionStatusEnum.Invalidated)
			End Select
		End With
	End Function

#End Region


#Region "CheckOnlineStatus"

	''' <summary>
	''' No incoming trace is written because the call has no input. The log level depends on how
	''' many locations report online: all gives Info online, none gives a Warning offline, and a mix
	''' gives a plain Info. An empty array passes the first test, 0 = 0, and is logged as online;
	''' the hook must return an array since it is iterated.
	''' </summary>
	Public Overridable Function CheckOnlineStatus() As AccessLocationItem() Implements IContractorService.CheckOnlineStatus
		Dim requestId As String = Guid.NewGuid.ToString
		Dim accessLocationItems() As AccessLocationItem = CheckOnlineStatus_Implementation(requestId)

		Session.Flow.TraceToVendorFlow(requestId, accessLocationItems)

		Dim onlineSystemCounter As Integer = 0
		For Each locationItem As AccessLocationItem In accessLocationItems
			If locationItem.SystemOnlineFlag Then
				onlineSystemCounter += 1
			End If
		Next locationItem

		If onlineSystemCounter = accessLocationItems.Length Then
			Session.Logger.Trace(LogLevel.Info, "Status sent, system is online")
		ElseIf onlineSystemCounter = 0 Then
			Session.Logger.Trace(LogLevel.Warning, "Status sent, system is offline")
		Else
			Session.Logger.Trace(LogLevel.Info, "Status sent")
		End If

		Return accessLocationItems
	End Function

#End Region


#Region "BlockPermissions"

	''' <summary>
	''' Same pattern as the identification calls, keyed by permission serial number: the success
	''' count is requested minus errors, and errors are matched back to call items by the serial
	''' number text.
	''' </summary>
	Public Overridable Function BlockPermissions(BlockPermissionCallItems() As BlockPermissionCallItem) As GWSDTACommon.PermissionError() Implements IContractorService.BlockPermissions

		Dim requestId As String = Guid.NewGuid.ToString
		Session.Flow.TraceFromVendorFlow(requestId, BlockPermissionCallItems)

		Dim permissionErrors() As GWSDTACommon.PermissionError = BlockPermissions_Implementation(requestId, BlockPermissionCallItems)

		Dim successCounter As Integer = BlockPermissionCallItems.Length - permissionErrors.Length

		Session.Flow.TraceToVendorFlow(requestId, permissionErrors)

		If permissionErrors.Length > 0 Then
			Session.Flow.TraceToVendorFlow(requestId, permissionErrors)
			For Each errInfo As GWSDTACommon.PermissionError In permissionErrors
				Session.Logger.Trace(LogLevel.Error, New MessageBuilder("Blocking failed", errInfo.PermissionSerialNumber, errInfo.ErrorMessage))
			Next errInfo
		End If

		If Session.Logger.IsValidLevel(LogLevel.Verbose) Then
			For Each callItem As BlockPermissionCallItem In BlockPermissionCallItems
				If Not permissionErrors.Any(Function(x) x.PermissionSerialNumber.ToString = callItem.PermissionSerialNumber.ToString) Then
					Session.Logger.Trace(LogLevel.Verbose, New MessageBuilder("Permission blocked", callItem.PermissionSerialNumber))
				End If
			Next callItem
		End If

		If successCounter > 0 Then
			Session.Logger.Trace(LogLevel.Info, New MessageBuilder("Blocking done").AppendItemCount(successCounter))
		End If

		Return permissionErrors
	End Function

#End Region


#Region "UnblockPermissions"

	''' <summary>
	''' Unblocks by serial number: errors are matched directly to the input strings, with the same
	''' requested-minus-errors success count.
	''' </summary>
	Public Overridable Function UnblockPermissions(PermissionSerialNumbers() As String) As GWSDTACommon.PermissionError() Implements IContractorService.UnblockPermissions

		Dim requestId As String = Guid.NewGuid.ToString
		Session.Flow.TraceFromVendorFlow(requestId, PermissionSerialNumbers)

		Dim permissionErrors() As GWSDTACommon.PermissionError = UnblockPermissions_Implementation(requestId, PermissionSerialNumbers)

		Dim successCounter As Integer = PermissionSerialNumbers.Length - permissionErrors.Length

		Session.Flow.TraceToVendorFlow(requestId, permissionErrors)
		If permissionErrors.Length > 0 Then
			Session.Flow.TraceToVendorFlow(requestId, permissionErrors)
			For Each errInfo As GWSDTACommon.PermissionError In permissionErrors
				Session.Logger.Trace(LogLevel.Error, New MessageBuilder("Unblocking failed", errInfo.PermissionSerialNumber, errInfo.ErrorMessage))
			Next errInfo
		End If

		If Session.Logger.IsValidLevel(LogLevel.Verbose) Then
			For Each permissionSerialNumber As String In PermissionSerialNumbers
				If Not permissionErrors.Any(Function(x) x.PermissionSerialNumber.ToString = permissionSerialNumber) Then
					Session.Logger.Trace(LogLevel.Verbose, New MessageBuilder("Permission unblocked", permissionSerialNumber))
				End If
			Next permissionSerialNumber
		End If

		If successCounter > 0 Then
			Session.Logger.Trace(LogLevel.Info, New MessageBuilder("Unblocking done").AppendItemCount(successCounter).ToString)
		End If

		Return permissionErrors
	End Function

#End Region


#End Region

#Region "BookOrders"

	''' <summary>
	''' Books a batch of orders one by one, each under a lock named after the catalog contract code
	''' and the order id. Unlike cancelation, a running publication throws. Any failure also stops
	''' the batch: a LockException is rethrown as is and other exceptions are wrapped with the
	''' order's confirmation number, so orders booked earlier in the batch stay booked while the
	''' caller receives only the exception.
	''' </summary>
	Public Overridable Function BookOrders(OrderInformations() As OrderInformation) As OrderConfirmation() Implements IContractorService.BookOrders
		If Session.Database.IsPublicationRunning(Session.Catalog) Then
			Throw New Exception("Catalog is being published")
		End If

		Dim orderConfirmations As New List(Of OrderConfirmation)

		For Each orderInformation As OrderInformation In OrderInformations
			Dim requestId As String = String.Format("{0}-{1}", Session.Catalog.ContractCode, orderInformation.Order.Id)
			Dim locked As Boolean = False
			Try
				Session.LockTransaction(requestId)
				locked = True
				Session.Flow.TraceFromVendorFlow(requestId, orderInformation)
				Dim orderConfirmation As OrderConfirmation = BookOrder(orderInformation)
				Session.Flow.TraceToVendorFlow(requestId, orderConfirmation)
				orderConfirmations.Add(orderConfirmation)
			Catch ex As LockException
				Throw
			Catch ex As Exception
				Throw New Exception(New MessageBuilder("Transaction failed", orderInformation.Order.ConfirmationNumber).ToString, ex)
			Finally
				If locked Then
					Session.UnlockTransaction(requestId)
				End If
			End Try
		Next orderInformation

		' IIf evaluates both branches, so ToArray runs even for an empty list. An empty list
		' yields Nothing, and the Object result is converted back to the array type on return.
		Return IIf(orderConfirmations.Count > 0, orderConfirmations.ToArray, Nothing)
	End Function


	''' <summary>
	''' Books one order. An order id that is already stored returns the confirmation of the stored
	''' order without booking again, so repeated calls do not book twice. A prevalidation failure
	''' returns a rejected confirmation and stores nothing. Otherwise the order is mapped to
	''' persistence objects, contacts are collected, and the items are confirmed or sent to the hook
	''' before being stored. The confirmation is therefore built from the same objects that were
	''' stored.
	''' </summary>
	Private Function BookOrder(orderInformation As OrderInformation) As OrderConfirmation

		Dim order As GDTAPersist.Order = Session.Database.RetrieveFirstOrderById(Session.Catalog, orderInformation.Order.Id, PersistenceDepthEnum.Shallow)
		If Not order Is Nothing Then
			Session.Logger.Trace(LogLevel.Warning, New MessageBuilder("Transaction already booked", orderInformation.Order.Id))
			Return GetAlreadyBookedOrderConfirmation(order)
		End If

		'Prevalidations
		Dim err As OrderError = IsOrderValid(orderInformation)
		If Not err.SuccessfulFlag Then
			Session.Logger.Trace(LogLevel.Error, New MessageBuilder("Transaction rejected", orderInformation.Order.Id, err.ErrorMessage))
			Return GetRejectedOrderConfirmation(orderInformation, err)
		End If

		Dim contactWrappers As New List(Of ContactWrapper)

		Dim persistedOrder As GDTAPersist.Order = GetPersistOrder(orderInformation, contactWrappers)

		'Call to AC
		BookOrderItems(persistedOrder.Id, GetSellerId(orderInformation), GetFlatOrderItems(persistedOrder))

		'Update database
		PersistBooking(persistedOrder, contactWrappers)

		Return GetOrderConfirmation(persistedOrder)
	End Function


	''' <summary>
	''' Stores new and updated contacts first, then the order, all in one transaction. The first
	''' failure stops the remaining steps, EndTransaction gets False and a PersistenceException is
	''' thrown.
	''' </summary>
	Private Sub PersistBooking(order As GDTAPersist.Order, contactWrappers As List(Of ContactWrapper))
		Dim success As Boolean = True
		Dim watch As Stopwatch = Stopwatch.StartNew

		Session.Database.BeginTransaction()

		For Each wrapper As ContactWrapper In contactWrappers
			success = wrapper.Store(Session.Database)
			If Not success Then Exit For
		Next wrapper

		If success Then
			success = Session.Database.AddNewOrder(Session.Partner, Session.Catalog, order, False)
		End If

		Session.Database.EndTransaction(success)
		If Not success Then
			Throw New PersistenceException(GB.Error)
		End If

		Session.Logger.Trace(LogLevel.Verbose, New MessageBuilder("Data stored").AppendElapsed(watch))
	End Sub


	''' <summary>
	''' Builds the confirmation from the booked order, listing main items and their direct sub items
	''' in one flat list and mapping the anonymous contact id to an empty string. The trace then
	''' counts each plain item and each ticket and, when any failed, logs the last error message
	''' seen. Example: two tickets with one failure give a Transaction failed line with that
	''' ticket's message.
	''' </summary>
	Private Function GetOrderConfirmation(order As GDTAPersist.Order) As OrderConfirmation

		Dim itemCount As Integer = 0
		Dim faultCount As Integer = 0
		Dim errorMessage As String = ""

		Dim orderConfirmation As New OrderConfirmation
		With orderConfirmation
			.TransactionContactID = GetContactId(order.ContactId)
			.OrderID = order.Id
			Dim orderItemList As New List(Of AbstractOrderItemConfirmation)
			For Each orderItem As AbstractOrderItem In order.OrderItems
				orderItemList.Add(GetConfirmation(orderItem))
				For Each subItem As AbstractOrderItem In orderItem.OrderItems
					orderItemList.Add(GetConfirmation(subItem))
				Next
			Next
			.OrderItemConfirmations = orderItemList.ToArray
		End With

		'Trace
		For Each orderItemConfirmation As AbstractOrderItemConfirmation In orderConfirmation.OrderItemConfirmations
			If TypeOf orderItemConfirmation Is TicketOrderItemConfirmation Then
				For Each itemConfirmation As TicketItemConfirmation In DirectCast(orderItemConfirmation, TicketOrderItemConfirmation).TicketItemConfirmations
					If Not itemConfirmation.OrderError.SuccessfulFlag Then
						faultCount += 1
						errorMessage = itemConfirmation.OrderError.ErrorMessage
					End If
					itemCount += 1
				Next itemConfirmation
			ElseIf TypeOf orderItemConfirmation Is OrderItemConfirmation Then
				Dim itemConfirmation As OrderItemConfirmation = DirectCast(orderItemConfirmation, OrderItemConfirmation)
				If Not itemConfirmation.OrderError.SuccessfulFlag Then
					faultCount += 1
					errorMessage = itemConfirmation.OrderError.ErrorMessage
				End If
				itemCount += 1
			End If
		Next orderItemConfirmation

		If faultCount = 0 Then
			Session.Logger.Trace(LogLevel.Info, New MessageBuilder("Transaction done", order.ConfirmationNumber))
		Else
			Session.Logger.Trace(LogLevel.Error, New MessageBuilder("Transaction failed", order.ConfirmationNumber, errorMessage))
		End If

		Return orderConfirmation
	End Function


#Region "Mapping persistance Objects => WS Objects (Confirmation)"

	''' <summary>
	''' Decides per item how it is confirmed. An item whose exact type is OrderItem is confirmed OK
	''' locally with a new reservation number. A productive item has all its tickets confirmed OK
	''' locally with no external reservation number. The remaining ticket order items are gathered
	''' and sent to the hook in one call, with a request id of the same form as the lock key used by
	''' BookOrders.
	''' </summary>
	Private Sub BookOrderItems(orderId As String, sellerId As String, orderItems As List(Of AbstractOrderItem))

		Dim ticketOrderItems As New List(Of GDTAPersist.TicketOrderItem)
		For Each item As AbstractOrderItem In orderItems

			If item.GetType Is GetType(GDTAPersist.OrderItem) Then
				SetConfirmation(DirectCast(item, GDTAPersist.OrderItem), GetErrorInfo(ErrorCodeEnum.OK))
			ElseIf item.OrderType = EOrderType.Productive Then
				SetConfirmations(DirectCast(item, GDTAPersist.TicketOrderItem), GetErrorInfo(ErrorCodeEnum.OK))
			ElseIf item.GetType Is GetType(GDTAPersist.TicketOrderItem) Then
				ticketOrderItems.Add(DirectCast(item, GDTAPersist.TicketOrderItem))
			End If
		Next

		If ticketOrderItems.Count > 0 Then
			Dim requestId As String = String.Format("{0}-{1}", Session.Catalog.ContractCode, orderId)
			BookTicketOrderItems_Implementation(requestId, orderId, sellerId, ticketOrderItems)
		End If
	End Sub


	''' <summary>
	''' Flattens main items and their direct sub items, which matches the two-level depth that
	''' IsOrderValid enforces.
	''' </summary>
	Private Function GetFlatOrderItems(order As GDTAPersist.Order) As List(Of AbstractOrderItem)

		Dim orderItems As New List(Of AbstractOrderItem)
		For Each mainItem As AbstractOrderItem In order.OrderItems
			orderItems.Add(mainItem)
			For Each subItem As AbstractOrderItem In mainItem.OrderItems
				orderItems.Add(subItem)
			Next subItem
		Next mainItem

		Return orderItems
	End Function

	''' <summary>
	''' For a B2B contact, the value of the first contact attribute with a fixed key is used. If
	''' that gives no value, the seller's TicketSellerID is used, and the result is an empty string
	''' when neither exists.
	''' </summary>
	Private Function GetSellerId(orderInfo As OrderInformation) As String
		Dim sellerId As String = ""

		With orderInfo.Order
			If Not IsNothing(.Contact) AndAlso TypeOf (.Contact) Is GWSDTACommon.B2BContact AndAlso Not .Contact.Attributes Is Nothing Then
				For Each attribute As GWSDTACommon.ContactAttribute In .Contact.Attributes
					If attribute.AttributeKey = "G7B2BCODE" Then
						sellerId = attribute.AttributeValue
						Exit For
					End If
				Next
			End If
		End With

		If String.IsNullOrEmpty(sellerId) AndAlso Not IsNothing(orderInfo.Seller) Then
			sellerId = orderInfo.Seller.TicketSellerID
		End If
		Return sellerId
	End Function


	''' <summary>
	''' Dispatches on the exact runtime type. Any other type yields Nothing, which
	''' GetOrderConfirmation's trace skips because it matches neither of its type tests.
	''' </summary>
	Private Function GetConfirmation(item As AbstractOrderItem) As AbstractOrderItemConfirmation

		'OrderItem
		If item.GetType Is GetType(GDTAPersist.OrderItem) Then
			Return GetConfirmation(DirectCast(item, GDTAPersist.OrderItem))
		End If

		'TicketOrderItem
		If item.GetType Is GetType(GDTAPersist.TicketOrderItem) Then
			Return GetConfirmation(DirectCast(item, GDTAPersist.TicketOrderItem))
		End If

		Return Nothing

	End Function


	Private Function GetConfirmation(orderItem As GDTAPersist.OrderItem) As OrderItemConfirmation

		Return New OrderItemConfirmation With
			{
				.ContactID = GetContactId(orderItem.ContactId),
				.OrderItemID = orderItem.Id,
				.OrderError = New OrderError(orderItem.SuccessfulFlag, orderItem.ErrorCode, orderItem.ErrorMessage),
				.ReservationNumber = orderItem.ReservationNumber
			}
	End Function


	Private Function GetConfirmation(ticketOrderItem As GDTAPersist.TicketOrderItem) As TicketOrderItemConfirmation

		Dim confirmation As New TicketOrderItemConfirmation
		With confirmation
			.ContactID = GetContactId(ticketOrderItem.ContactId)
			.TicketOrderItemID = ticketOrderItem.Id

			Dim TicketItemConfirmations As New List(Of TicketItemConfirmation)
			For Each ticketItem As GDTAPersist.TicketItem In ticketOrderItem.TicketItems
				TicketItemConfirmations.Add(GetConfirmation(ticketItem))
			Next ticketItem

			.TicketItemConfirmations = TicketItemConfirmations.ToArray

		End With

		Return confirmation
	End Function

	Private Function GetConfirmation(ticketItem As GDTAPersist.TicketItem) As TicketItemConfirmation

		Return New TicketItemConfirmation With
		  {
			  .ContactID = GetContactId(ticketItem.ContactId),
			  .TicketItemID = ticketItem.Id,
			  .OrderError = New OrderError(ticketItem.SuccessfulFlag, ticketItem.ErrorCode, ticketItem.ErrorMessage),
			  .ReservationNumber = ticketItem.ReservationNumber
		  }
	End Function

#End Region


#Region "Mapping WS Objects (Order) => persistance Objects"

	''' <summary>
	''' Maps the incoming order to a new persistence order. A ContactWrapper is built for the order
	''' contact and for each item and ticket, so equal contacts share one id within the request.
	''' Main items are mapped with a multiplier of 1 and sub items with the main item's mapped
	''' Quantity, so a sub quantity of 3 under a main quantity of 2 is stored as 6. Attributes that
	''' GetPersistAttribute cannot map are dropped.
	''' </summary>
	Private Function GetPersistOrder(orderInfo As OrderInformation, ByRef contactWrappers As List(Of ContactWrapper)) As GDTAPersist.Order
		Dim order As New GDTAPersist.Order
		With order
			.Id = orderInfo.Order.Id
			.PaymentTransactionCode = orderInfo.Order.PaymentTransactionCode
			.VoucherNumber = orderInfo.Order.VoucherNumber
			.ConfirmationNumber = orderInfo.Order.ConfirmationNumber
			.DeliveryMode = GetPersistDeliveryMode(orderInfo.Order)
			.Date = orderInfo.Order.Date
			.ContactId = (New ContactWrapper(orderInfo.Order.Contact, Session, contactWrappers)).ContactId
			' Booked orders have an empty CanceledId; PersistCancelation fills it on cancelation
			' orders.
			.CanceledId = ""
			If Not IsNothing(orderInfo.Seller) Then
				.TicketSellerId = orderInfo.Seller.TicketSellerID
				.TicketSellerName = orderInfo.Seller.TicketSellerName
			End If
			If Not orderInfo.Order.Attributes Is Nothing Then
				For Each attribute As GWSDTACommon.Attribute In orderInfo.Order.Attributes
					Dim attrib As AbstractAttribute = GetPersistAttribute(attribute)
					If Not IsNothing(attrib) Then
						.Attributes.Add(attrib)
					End If
				Next attribute
			End If
			For Each orderItem As GWSDTACommon.OrderItem In orderInfo.Order.OrderItems
				Dim itemPersist As AbstractOrderItem = GetPersistOrderItem(orderItem, 1, contactWrappers)
				.OrderItems.Add(itemPersist)
				If Not orderItem.OrderItems Is Nothing Then
					For Each subItem As GWSDTACommon.OrderItem In orderItem.OrderItems
						itemPersist.OrderItems.Add(GetPersistOrderItem(subItem, itemPersist.Quantity, contactWrappers))
					Next subItem
				End If
			Next orderItem
		End With

		Return order
	End Function

	''' <summary>
	''' Only the two counter modes are mapped; an unspecified mode or any other value becomes
	''' NEW_PERMISSION.
	''' </summary>
	Private Function GetPersistDeliveryMode(order As GWSDTACommon.Order) As GDta.GDeclaration.EDeliveryMode

		If order.DeliveryModeSpecified Then
			Select Case order.DeliveryMode
				Case GWSDTACommon.DeliveryModeEnum.Counter_payment
					Return EDeliveryMode.PAYMENT
				Case GWSDTACommon.DeliveryModeEnum.Pickup_at_counter
					Return EDeliveryMode.PICKUP
			End Select
		End If

		Return EDeliveryMode.NEW_PERMISSION
	End Function

	''' <summary>
	''' Creates the persistence item that matches the exact incoming type; package items are
	''' rejected by IsOrderItemValid before mapping, so they do not reach this point. Ticket order
	''' items also take the validity, the depot flag and one persistence ticket per incoming ticket.
	''' mainQuantity scales the stored quantity as described for GetPersistOrder.
	''' </summary>
	Private Function GetPersistOrderItem(orderItem As GWSDTACommon.OrderItem, mainQuantity As Integer, ByRef contactWrappers As List(Of ContactWrapper)) As AbstractOrderItem
		Dim itemPersist As AbstractOrderItem = Nothing
		If orderItem.GetType() Is GetType(GWSDTACommon.OrderItem) Then
			itemPersist = New GDTAPersist.OrderItem
		ElseIf orderItem.GetType() Is GetType(GWSDTACommon.TicketOrderItem) Then
			itemPersist = New GDTAPersist.TicketOrderItem
		End If

		With itemPersist
			.Id = orderItem.Id
			.ProductId = orderItem.ProductId
			.ContactId = New ContactWrapper(orderItem.Contact, Session, contactWrappers).ContactId
			.ConsumerCategoryId = orderItem.ConsumerCategoryId
			.PriceCategoryId = orderItem.PriceCategoryId
			' IsQuantityValid has limited the unsigned incoming quantity to 1 through
			' Int32.MaxValue before mapping, which keeps the CInt conversion in range.
			.Quantity = mainQuantity * CInt(orderItem.Quantity)
			.TicketPrice = orderItem.UnitPrice.Amount
			.CurrencyCode = orderItem.UnitPrice.CurrencyCode.ToString()
			.OrderType = GetPersistOrderType(orderItem.OrderType)
			.OperationType = EOperationType.CREATE_PRODUCT
			If Not orderItem.Attributes Is Nothing Then
				For Each attribute As GWSDTACommon.Attribute In orderItem.Attributes
					Dim attrib As AbstractAttribute = GetPersistAttribute(attribute)
					If Not IsNothing(attrib) Then
						.Attributes.Add(attrib)
					End If
				Next attribute
			End If

		End With

		If itemPersist.GetType Is GetType(GDTAPersist.TicketOrderItem) Then
			Dim wsTicketOrderItem As GWSDTACommon.TicketOrderItem = orderItem
			With DirectCast(itemPersist, GDTAPersist.TicketOrderItem)
				.ValidFrom = wsTicketOrderItem.ValidFrom
				.ValidFromSpecified = wsTicketOrderItem.ValidFromSpecified
				.IsDepotTicket = wsTicketOrderItem.IsDepotTicket
				For Each ticketItem As GWSDTACommon.TicketItem In wsTicketOrderItem.TicketItems
					.TicketItems.Add(GetPersistTicketItem(ticketItem, contactWrappers))
				Next ticketItem
			End With
		End If

		Return itemPersist
	End Function

	''' <summary>
	''' Converts an attribute according to the exact type of its value. A missing key, a Nothing
	''' value or an unsupported value type is logged as a warning and yields Nothing, which the
	''' callers skip. Binary values also keep the attribute type id and MIME type, while image
	''' values keep only their data.
	''' </summary>
	Private Function GetPersistAttribute(attribute As GWSDTACommon.Attribute) As AbstractAttribute

		Dim attrib As AbstractAttribute = Nothing
		With attribute
			If String.IsNullOrEmpty(attribute.Key) Then
				Session.Logger.Trace(LogLevel.Warning, "Attribute key is empty")
				Return Nothing
			End If
			If IsNothing(attribute.Value) Then
				Session.Logger.Trace(LogLevel.Warning, "Attribute value is null")
				Return Nothing
			End If

			If .Value.GetType() Is GetType(GWSDTACommon.StringAttributeValue) Then
				Return New GDTAPersist.StringAttribute(.Key, DirectCast(.Value, GWSDTACommon.StringAttributeValue).Value)
			End If
			If .Value.GetType() Is GetType(GWSDTACommon.ImageAttributeValue) Then
				Return New GDTAPersist.ImageAttribute(.Key, DirectCast(.Value, GWSDTACommon.ImageAttributeValue).Value.Data)
			End If
			If .Value.GetType() Is GetType(GWSDTACommon.IntAttributeValue) Then
				Return New GDTAPersist.IntAttribute(.Key, DirectCast(.Value, GWSDTACommon.IntAttributeValue).Value)
			End If
			If .Value.GetType() Is GetType(GWSDTACommon.LongAttributeValue) Then
				Return New GDTAPersist.LongAttribute(.Key, DirectCast(.Value, GWSDTACommon.LongAttributeValue).Value)
			End If
			If .Value.GetType() Is GetType(GWSDTACommon.UnsignedLongAttributeValue) Then
				Return New GDTAPersist.ULongAttribute(.Key, DirectCast(.Value, GWSDTACommon.UnsignedLongAttributeValue).Value)
			End If
			If .Value.GetType() Is GetType(GWSDTACommon.DateAttributeValue) Then
				Return New GDTAPersist.DateAttribute(.Key, DirectCast(.Value, GWSDTACommon.DateAttributeValue).Value)
			End If
			If .Value.GetType() Is GetType(GWSDTACommon.DateTimeAttributeValue) Then
				Return New GDTAPersist.DateTimeAttribute(.Key, DirectCast(.Value, GWSDTACommon.DateTimeAttributeValue).Value)
			End If
			If .Value.GetType() Is GetType(GWSDTACommon.BooleanAttributeValue) Then
				Return New GDTAPersist.BooleanAttribute(.Key, DirectCast(.Value, GWSDTACommon.BooleanAttributeValue).Value)
			End If
			If .Value.GetType() Is GetType(GWSDTACommon.BinaryAttributeValue) Then
				Dim binAttribute As GWSDTACommon.BinaryAttributeValue = .Value
				Return New GDTAPersist.BinaryAttribute(.Key, binAttribute.Value, .AttributeTypeId, binAttribute.Mimetype)
			End If
			If .Value.GetType() Is GetType(GWSDTACommon.DecimalAttributeValue) Then
				Return New GDTAPersist.DecimalAttribute(.Key, DirectCast(.Value, GWSDTACommon.DecimalAttributeValue).Value)
			End If

			Session.Logger.Trace(LogLevel.Warning, String.Format("Attribute type ({0}) is not supported", .Value.GetType.ToString))
			Return Nothing
		End With

	End Function

	''' <summary>
	''' Maps one ticket, taking its contact id and, for a B2C contact, its photo from a
	''' ContactWrapper that joins the shared list; only the first identification is kept.
	''' </summary>
	Private Function GetPersistTicketItem(ticketItem As GWSDTACommon.TicketItem, ByRef contactWrappers As List(Of ContactWrapper)) As GDTAPersist.TicketItem
		Dim outputTicketItem As GDTAPersist.TicketItem = New GDTAPersist.TicketItem
		Dim wrapper As New ContactWrapper(ticketItem.Contact, Session, contactWrappers)
		With outputTicketItem
			.Id = ticketItem.Id
			.Identification = GetPersistIdentification(ticketItem.Identifications)
			.PermissionSerialNumber = ticketItem.PermissionSerialNumber
			.ContactId = wrapper.ContactId
			.Photo = wrapper.Photo
			If Not ticketItem.Attributes Is Nothing Then
				For Each attribute As GWSDTACommon.Attribute In ticketItem.Attributes
					Dim attrib As AbstractAttribute = GetPersistAttribute(attribute)
					If Not IsNothing(attrib) Then
						.Attributes.Add(attrib)
					End If
				Next attribute
			End If
		End With

		Return outputTicketItem
	End Function

	''' <summary>
	''' IsTicketItemValid requires exactly one identification unless the ticket is booked without a
	''' data carrier, so taking the first loses nothing for validated tickets.
	''' </summary>
	Private Function GetPersistIdentification(identifications As GWSDTACommon.Identification()) As GDTAPersist.AbstractIdentification
		If identifications Is Nothing OrElse identifications.Length = 0 Then Return Nothing

		Return GetPersistIdentification(identifications(0))
	End Function

	''' <summary>
	''' Maps data carrier and barcode identifications, and any other kind gives Nothing. A
	''' non-unique reservation identifier barcode is stored with the UniqueReservationIdentifier
	''' symbology, and any other barcode symbology is stored as BarCode.
	''' </summary>
	Protected Function GetPersistIdentification(identification As GWSDTACommon.Identification) As GDTAPersist.AbstractIdentification
		If identification Is Nothing Then Return Nothing

		If TypeOf (identification) Is GWSDTACommon.DataCarrierDescriptor Then
			Dim dcd As GWSDTACommon.DataCarrierDescriptor = DirectCast(identification, GWSDTACommon.DataCarrierDescriptor)
			Return New GDTAPersist.DataCarrierDescriptor(dcd.ChipId, dcd.SerialNumber, dcd.LuhnNumber)
		End If

		If TypeOf (identification) Is GWSDTACommon.BarcodeIdentification Then
			Dim bid As GWSDTACommon.BarcodeIdentification = DirectCast(identification, GWSDTACommon.BarcodeIdentification)
			If bid.Symbology = GWSDTACommon.BarcodeSymbologyEnum.NonuniqueReservationIdentifier Then
				Return New GDTAPersist.BarcodeIdentification(bid.Identificator, GDTAPersist.BarcodeSymbologyEnum.UniqueReservationIdentifier)
			Else
				Return New GDTAPersist.BarcodeIdentification(bid.Identificator, GDTAPersist.BarcodeSymbologyEnum.BarCode)
			End If
		End If

		Return Nothing
	End Function

	''' <summary>
	''' Unknown order type codes fall back to Retry, the same as an explicit Retry.
	''' </summary>
	Private Function GetPersistOrderType(OrderType As GWSDTACommon.OrderTypeCode) As GDta.GDeclaration.EOrderType

		Select Case OrderType
			Case GWSDTACommon.OrderTypeCode.Productive
				Return EOrderType.Productive
			Case GWSDTACommon.OrderTypeCode.Reserved
				Return EOrderType.Reserved
			Case GWSDTACommon.OrderTypeCode.Retry
				Return EOrderType.Retry
			Case Else
				Return EOrderType.Retry
		End Select
	End Function

#End Region


#Region "Mapping WS Objects (Confirmation) => persistance Objects (AlreadyBooked)"

	''' <summary>
	''' Rebuilds the confirmation of an order that is already stored, from the stored values, with
	''' the same flat layout as GetOrderConfirmation but without its trace lines.
	''' </summary>
	Private Function GetAlreadyBookedOrderConfirmation(order As GDTAPersist.Order) As OrderConfirmation
		Dim orderConfirmation As New OrderConfirmation
		With orderConfirmation
			.OrderID = order.Id
			.TransactionContactID = GetContactId(order.ContactId)
			Dim orderItemList As New List(Of AbstractOrderItemConfirmation)
			For Each orderItem As AbstractOrderItem In order.OrderItems
				orderItemList.Add(GetAlreadyBookedOrderItemConfirmation(orderItem))
				For Each subItem As AbstractOrderItem In orderItem.OrderItems
					orderItemList.Add(GetAlreadyBookedOrderItemConfirmation(subItem))
				Next subItem
			Next orderItem
			.OrderItemConfirmations = orderItemList.ToArray
		End With
		Return orderConfirmation
	End Function

	Private Function GetAlreadyBookedOrderItemConfirmation(orderItem As AbstractOrderItem) As AbstractOrderItemConfirmation
		Dim itemConfirmation As AbstractOrderItemConfirmation = Nothing

		If orderItem.GetType() Is GetType(GDTAPersist.TicketOrderItem) Then
			itemConfirmation = GetAlreadyBookedTicketOrderItemConfirmation(DirectCast(orderItem, GDTAPersist.TicketOrderItem))
		ElseIf orderItem.GetType() Is GetType(GDTAPersist.OrderItem) Then
			itemConfirmation = GetAlreadyBookedOrderItemConfirmation(DirectCast(orderItem, GDTAPersist.OrderItem))
		End If

		Return itemConfirmation
	End Function

	Private Function GetAlreadyBookedOrderItemConfirmation(orderItem As GDTAPersist.OrderItem) As OrderItemConfirmation
		Return New OrderItemConfirmation With
		{
			.ContactID = GetContactId(orderItem.ContactId),
			.OrderItemID = orderItem.Id,
			.ReservationNumber = orderItem.ReservationNumber,
			.OrderError = New OrderError(orderItem.SuccessfulFlag, orderItem.ErrorCode, orderItem.ErrorMessage)
		}
	End Function

	Private Function GetAlreadyBookedTicketOrderItemConfirmation(orderItem As GDTAPersist.TicketOrderItem) As TicketOrderItemConfirmation
		Dim confirmation As New TicketOrderItemConfirmation
		With confirmation
			.ContactID = GetContactId(orderItem.ContactId)
			.TicketOrderItemID = orderItem.Id
			Dim TicketItemConfirmations As New List(Of TicketItemConfirmation)
			For Each ticketItem As GDTAPersist.TicketItem In orderItem.TicketItems
				TicketItemConfirmations.Add(GetAlreadyBookedTicketItemConfirmation(ticketItem))
			Next ticketItem
			.TicketItemConfirmations = TicketItemConfirmations.ToArray
		End With
		Return confirmation
	End Function

	Private Function GetAlreadyBookedTicketItemConfirmation(ticketItem As GDTAPersist.TicketItem) As TicketItemConfirmation
		Return New TicketItemConfirmation With
		{
			.TicketItemID = ticketItem.Id,
			.ContactID = GetContactId(ticketItem.ContactId),
			.OrderError = New OrderError(ticketItem.SuccessfulFlag, ticketItem.ErrorCode, ticketItem.ErrorMessage),
			.ReservationNumber = ticketItem.ReservationNumber
		}
	End Function

#End Region


#Region "Prevalidations"

	''' <summary>
	''' Runs the item checks on main items and their sub items and returns the first failure. A main
	''' ticket item must carry exactly as many tickets as its quantity; for example, quantity 3 with
	''' 2 tickets fails with InvalidTicketItemsCount. Sub items must not have sub items of their
	''' own, which limits orders to two levels. With no items, the initial success is returned.
	''' </summary>
	Protected Overridable Function IsOrderValid(orderInformation As OrderInformation) As OrderError

		Dim prevalidationResult As New OrderError(True)
		For Each orderItem As GWSDTACommon.OrderItem In orderInformation.Order.OrderItems
			prevalidationResult = IsOrderItemValid(orderItem)
			If Not prevalidationResult.SuccessfulFlag Then Return prevalidationResult

			' Only main ticket items get the count check; sub items are checked by
			' IsOrderItemValid alone.
			If TypeOf orderItem Is GWSDTACommon.TicketOrderItem AndAlso CInt(orderItem.Quantity) <> DirectCast(orderItem, GWSDTACommon.TicketOrderItem).TicketItems.Length Then
				Return New OrderError(False, GetErrorInfo(ErrorCodeEnum.InvalidTicketItemsCount))
			End If

			If orderItem.OrderItems IsNot Nothing Then
				For Each subItem As GWSDTACommon.OrderItem In orderItem.OrderItems
					prevalidationResult = IsOrderItemValid(subItem)
					If Not prevalidationResult.SuccessfulFlag Then Return prevalidationResult

					If subItem.OrderItems IsNot Nothing AndAlso subItem.OrderItems.Length > 0 Then
						Return New OrderError(False, GetErrorInfo(ErrorCodeEnum.InvalidLinkDepth))
					End If
				Next
			End If
		Next

		Return prevalidationResult

	End Function

	''' <summary>
	''' Package items are refused outright. Otherwise the quantity must be in range, and a ticket
	''' order item must contain at least one ticket, each passing IsTicketItemValid. The first
	''' failing ticket decides the result.
	''' </summary>
	Protected Overridable Function IsOrderItemValid(orderItem As GWSDTACommon.OrderItem) As OrderError

		'Check the type of orderItem
		If TypeOf orderItem Is PackageOrderItem Then
			Return New OrderError(False, GetErrorInfo(ErrorCodeEnum.PackageOrderItemNotSupported))
		End If

		Dim errorInfo As ErrorInformation = IsQuantityValid(orderItem.Quantity)
		If Not IsNothing(errorInfo) Then
			Return New OrderError(False, errorInfo)
		End If

		'Check all ticketItems
		If TypeOf orderItem Is GWSDTACommon.TicketOrderItem Then
			Dim ticketOrderItem As GWSDTACommon.TicketOrderItem = orderItem

			'Check the presence of ticketItems
			If ticketOrderItem.TicketItems Is Nothing OrElse ticketOrderItem.TicketItems.Length = 0 Then
				Return New OrderError(False, GetErrorInfo(ErrorCodeEnum.TicketItemsAreMissing))
			End If

			For Each ticketItem As GWSDTACommon.TicketItem In ticketOrderItem.TicketItems
				Dim orderError As OrderError = IsTicketItemValid(ticketItem)
				If Not orderError.SuccessfulFlag Then Return orderError
			Next ticketItem
		End If

		Return New OrderError(True)
	End Function

	''' <summary>
	''' Accepts 1 through Int32.MaxValue, the range that the Integer quantity fields can hold. 0 and
	''' larger values return QuantityValueNotSupported, while Nothing means valid.
	''' </summary>
	Protected Overridable Function IsQuantityValid(quantity As ULong) As ErrorInformation

		If quantity = 0 Or quantity > Int32.MaxValue Or quantity < Int32.MinValue Then
			Return GetErrorInfo(ErrorCodeEnum.QuantityValueNotSupported)
		End If

		Return Nothing
	End Function

	''' <summary>
	''' Tickets booked without a data carrier need no identification. Any other ticket needs exactly
	''' one, and it must be a supported barcode or a data carrier descriptor.
	''' </summary>
	Protected Overridable Function IsTicketItemValid(ticketItem As GWSDTACommon.TicketItem) As OrderError

		If ticketItem.IsBookingWithoutDatacarrier Then Return New OrderError(True)

		'Check the presence of one identification
		If ticketItem.Identifications Is Nothing OrElse ticketItem.Identifications.Length <> 1 Then
			Return New OrderError(False, GetErrorInfo(ErrorCodeEnum.IdentificationNotSupported))
		End If

		Return IsIdentificationValid(ticketItem.Identifications(0))
	End Function

	Private Function IsIdentificationValid(identification As GWSDTACommon.Identification) As OrderError

		If TypeOf (identification) Is GWSDTACommon.BarcodeIdentification Then
			Return IsBarcodeSymbologyValid(identification)
		ElseIf TypeOf (identification) Is GWSDTACommon.DataCarrierDescriptor Then
			Return New OrderError(True)
		Else
			Return New OrderError(False, GetErrorInfo(ErrorCodeEnum.IdentificationNotSupported))
		End If
	End Function

	''' <summary>
	''' Only plain barcodes and non-unique reservation identifiers are accepted; these are the two
	''' symbologies that GetPersistIdentification maps.
	''' </summary>
	Private Function IsBarcodeSymbologyValid(barcodeIdentification As GWSDTACommon.BarcodeIdentification) As OrderError

		Select Case barcodeIdentification.Symbology
			Case GWSDTACommon.BarcodeSymbologyEnum.BarCode,
					 GWSDTACommon.BarcodeSymbologyEnum.NonuniqueReservationIdentifier
				Return New OrderError(True)
			Case Else
				Return New OrderError(False, GetErrorInfo(ErrorCodeEnum.IdentificationNotSupported))
		End Select
	End Function

#End Region


#Region "RejectOrder"

	''' <summary>
	''' Builds a rejection for the whole order with the same error on every item, including package
	''' sub items and linked sub items, flattened recursively. Nothing is stored, yet each rejected
	''' plain item and ticket gets a freshly generated reservation number, and the transaction
	''' contact id is empty.
	''' </summary>
	Private Function GetRejectedOrderConfirmation(OrderInformation As OrderInformation, orderError As OrderError) As OrderConfirmation
		Dim rejectedOrderConfirmation As New OrderConfirmation
		With rejectedOrderConfirmation
			.OrderID = OrderInformation.Order.Id
			.TransactionContactID = ""
			Dim rejectedOrderItemConfirmations As New List(Of AbstractOrderItemConfirmation)
			If Not OrderInformation.Order.OrderItems Is Nothing Then
				For Each orderItem As GWSDTACommon.OrderItem In OrderInformation.Order.OrderItems
					rejectedOrderItemConfirmations.AddRange(GetRejectedOrderItemConfirmations(orderItem, orderError))
				Next orderItem
			End If
			.OrderItemConfirmations = rejectedOrderItemConfirmations.ToArray
		End With

		Return rejectedOrderConfirmation
	End Function

	Private Function GetRejectedOrderItemConfirmations(orderItem As GWSDTACommon.OrderItem, orderError As OrderError) As AbstractOrderItemConfirmation()

		Dim rejectedOrderItemConfirmations As New List(Of AbstractOrderItemConfirmation)

		rejectedOrderItemConfirmations.Add(GetRejectedOrderItemConfirmation(orderItem, orderError))

		If orderItem.GetType() Is GetType(GWSDTACommon.PackageOrderItem) Then
			Dim packageOrderItem As GWSDTACommon.PackageOrderItem = orderItem
			If Not packageOrderItem.PackageOrderSubItems Is Nothing Then
				For Each subItem As GWSDTACommon.OrderItem In packageOrderItem.PackageOrderSubItems
					rejectedOrderItemConfirmations.AddRange(GetRejectedOrderItemConfirmations(subItem, orderError))
				Next
			End If
		End If

		If Not orderItem.OrderItems Is Nothing Then
			For Each subItem As GWSDTACommon.OrderItem In orderItem.OrderItems
				rejectedOrderItemConfirmations.AddRange(GetRejectedOrderItemConfirmations(subItem, orderError))
			Next
		End If

		Return rejectedOrderItemConfirmations.ToArray

	End Function

	''' <summary>
	''' A ticket order item confirmation carries the error on each of its tickets rather than on
	''' itself.
	''' </summary>
	Private Function GetRejectedOrderItemConfirmation(orderItem As GWSDTACommon.OrderItem, orderError As OrderError) As AbstractOrderItemConfirmation

		Dim rejectedOrderItemConfirmation As AbstractOrderItemConfirmation

		If orderItem.GetType Is GetType(GWSDTACommon.TicketOrderItem) Then
			Dim ticketOrderItem As GWSDTACommon.TicketOrderItem = orderItem

			rejectedOrderItemConfirmation = New TicketOrderItemConfirmation
			With DirectCast(rejectedOrderItemConfirmation, TicketOrderItemConfirmation)
				.TicketOrderItemID = ticketOrderItem.Id
				.TicketItemConfirmations = GetRejectedTicketItemConfirmations(ticketOrderItem.TicketItems, orderError)
			End With

		Else
			rejectedOrderItemConfirmation = New OrderItemConfirmation
			With DirectCast(rejectedOrderItemConfirmation, OrderItemConfirmation)
				.OrderItemID = orderItem.Id
				.OrderError = orderError
				.ReservationNumber = Synchronizer.GetNewReservationNumber()
			End With

		End If

		Return rejectedOrderItemConfirmation

	End Function

	Private Function GetRejectedTicketItemConfirmations(ticketItems() As GWSDTACommon.TicketItem, orderError As OrderError) As TicketItemConfirmation()

		Dim rejectedItemConfirmations As New List(Of TicketItemConfirmation)
		If Not ticketItems Is Nothing Then
			For Each ticketItem As GWSDTACommon.TicketItem In ticketItems
				Dim ticketItemConfirmation As New TicketItemConfirmation
				ticketItemConfirmation.TicketItemID = ticketItem.Id
				ticketItemConfirmation.OrderError = orderError
				ticketItemConfirmation.ReservationNumber = Synchronizer.GetNewReservationNumber()
				rejectedItemConfirmations.Add(ticketItemConfirmation)
			Next
		End If

		Return rejectedItemConfirmations.ToArray
	End Function

#End Region

#End Region

#Region "Synchro"

	''' <summary>
	''' Records a result on a ticket: error code and message, the reservation number from the
	''' external system and a new local reservation number from the Synchronizer.
	''' CancelTicketOrderItem later skips tickets whose external number is empty, so tickets
	''' confirmed without one are only cancelled locally.
	''' </summary>
	Private Sub SetConfirmation(ticketItem As GDTAPersist.TicketItem, errorCode As Integer, errorMessage As String, acReservationNumber As String)

		With ticketItem
			.ErrorCode = errorCode
			.ErrorMessage = errorMessage
			.ACReservationNumber = acReservationNumber
			.ReservationNumber = Synchronizer.GetNewReservationNumber()
		End With

	End Sub

	Protected Sub SetConfirmation(ticketItem As GDTAPersist.TicketItem, errorInfo As ErrorInformation, acReservationNumber As String)
		SetConfirmation(ticketItem, errorInfo.ErrorCode, errorInfo.ErrorMessage, acReservationNumber)
	End Sub


	''' <summary>
	''' Here the confirmation's ReservationNumber is stored as the external reservation number.
	''' </summary>
	Protected Sub SetConfirmation(ticketItem As GDTAPersist.TicketItem, confirmation As GWSDTACommon.TicketItemConfirmation)
		SetConfirmation(ticketItem, confirmation.OrderError.ErrorCode, confirmation.OrderError.ErrorMessage, confirmation.ReservationNumber)
	End Sub


	Protected Sub SetConfirmation(ticketItem As GDTAPersist.TicketItem, errorInfo As ErrorInformation)
		SetConfirmation(ticketItem, errorInfo.ErrorCode, errorInfo.ErrorMessage, "")
	End Sub


	''' <summary>
	''' Plain items get a code, a message and a new local reservation number; they have no external
	''' number.
	''' </summary>
	Protected Sub SetConfirmation(orderItem As GDTAPersist.OrderItem, errorInfo As ErrorInformation)
		With orderItem
			.ErrorCode = errorInfo.ErrorCode
			.ErrorMessage = errorInfo.ErrorMessage
			.ReservationNumber = Synchronizer.GetNewReservationNumber()
		End With
	End Sub


	''' <summary>
	''' Confirms each ticket of the item with the same result and no external number, as done for
	''' productive items.
	''' </summary>
	Protected Sub SetConfirmations(ticketOrderItem As GDTAPersist.TicketOrderItem, errorInfo As ErrorInformation)
		With ticketOrderItem
			For Each ticketItem As GDTAPersist.TicketItem In .TicketItems
				SetConfirmation(ticketItem, errorInfo)
			Next
		End With
	End Sub

#End Region

#Region "GetData"

	''' <summary>
	''' Returns the version stored in the database, paired with a fixed second value.
	''' </summary>
	Public Overridable Function GetVersion() As GWSDTACommon.Version Implements IContractorService.GetVersion
		Dim version As String = Session.Database.RetrieveVersion
		Session.Logger.Trace(LogLevel.Info, "Version sent")
		Return New GWSDTACommon.Version(version, "V9")
	End Function

	''' <summary>
	''' Returns the catalog stored as XML for the session catalog, deserialized with XmlSerializer.
	''' A missing or empty XML and any deserialization error are both raised as plain exceptions
	''' with a short message.
	''' </summary>
	Public Overridable Function GetProductCatalog() As GWSDTACommon.Catalog Implements IContractorService.GetProductCatalog
		Dim ProductCatalog As GWSDTACommon.Catalog = Nothing
		Dim xml As String = Session.Database.RetrieveCatalogData(Session.Catalog)

		If String.IsNullOrEmpty(xml) Then
			Throw New Exception("Catalog not found")
		End If

		ProductCatalog = New GWSDTACommon.Catalog
		Try
			Dim serializer As XmlSerializer = New XmlSerializer(GetType(GWSDTACommon.Catalog))
			Dim reader As New StringReader(xml)
			ProductCatalog = DirectCast(serializer.Deserialize(reader), GWSDTACommon.Catalog)
		Catch ex As Exception
			Throw New Exception("Deserialization failed")
		End Try

		Session.Logger.Trace(LogLevel.Info, "Catalog sent")
		Return ProductCatalog

	End Function

	''' <summary>
	''' Same approach as GetProductCatalog, applied to the contractor data of the session catalog.
	''' </summary>
	Public Overridable Function GetContractorData() As GWSDTACommon.Contractor Implements IContractorService.GetContractorData
		Dim Contractor As GWSDTACommon.Contractor
		Dim xml As String = Session.Database.RetrieveContractorData(Session.Catalog)

		If String.IsNullOrEmpty(xml) Then
			Throw New Exception("Contractor not found")
		End If

		Contractor = New GWSDTACommon.Contractor
		Try
			Dim serializer As XmlSerializer = New XmlSerializer(GetType(GWSDTACommon.Contractor))
			Dim reader As New StringReader(xml)
			Contractor = DirectCast(serializer.Deserialize(reader), GWSDTACommon.Contractor)
		Catch ex As Exception
			Throw New Exception("Deserialization failed")
		End Try

		Session.Logger.Trace(LogLevel.Info, "Contractor sent")
		Return Contractor
	End Function

#End Region


#Region "NotImplemented"

	''' <summary>
	''' Cancels the given tickets externally. It receives a clone whose list holds only cancelable
	''' tickets. Returned errors are matched by ItemId to those tickets, errors for other ids are
	''' ignored, and Nothing means all succeeded.
	''' </summary>
	Protected MustOverride Function CancelTicketOrderItem_Implementation(requestId As String, ticketOrderItem As GDTAPersist.TicketOrderItem) As CancelationError()

	Protected MustOverride Function GetPermission_Implementation(requestId As String, PermissionSerialNumber As String) As GWSDTACommon.Permission

	Protected MustOverride Function GetPermissions_Implementation(requestId As String, Identification As GWSDTACommon.Identification, StartDate As Date, StartDateSpecified As Boolean, EndDate As Date, EndDateSpecified As Boolean, OnlyValidOnes As Boolean) As GWSDTACommon.Permission()

	''' <summary>
	''' The identification and permission block and unblock hooks must return arrays, not Nothing,
	''' since their callers read Length. Each returned error should stand for one failed input so
	''' that the success count stays correct.
	''' </summary>
	Protected MustOverride Function UnblockIdentifications_Implementation(requestId As String, Identifications() As Identification) As IdentificationError()

	Protected MustOverride Function BlockIdentifications_Implementation(requestId As String, BlockIdentificationCallItems() As BlockIdentificationCallItem) As IdentificationError()

	''' <summary>
	''' Receives each distinct identifier once and should answer with statuses keyed by
	''' TicketItemId. Missing answers become Blocked, and Nothing is accepted.
	''' </summary>
	Protected MustOverride Function CheckIdentifiersConsumptionStatus_Implementation(requestId As String, identifiers As List(Of GDTAPersist.ConsumptionIdentifier)) As ConsumptionItem()

	''' <summary>
	''' The result is iterated by CheckOnlineStatus, so an array is expected.
	''' </summary>
	Protected MustOverride Function CheckOnlineStatus_Implementation(requestId As String) As AccessLocationItem()

	''' <summary>
	''' Receives the non-productive ticket order items of one order. The protected SetConfirmation
	''' overloads are available for recording results on their tickets, and what is recorded there
	''' is what PersistBooking stores and GetOrderConfirmation reports.
	''' </summary>
	Protected MustOverride Sub BookTicketOrderItems_Implementation(requestId As String, orderId As String, sellerId As String, orderItems As List(Of GDTAPersist.TicketOrderItem))

	Protected MustOverride Function BlockPermissions_Implementation(requestId As String, BlockPermissionCallItems() As BlockPermissionCallItem) As GWSDTACommon.PermissionError()

	Protected MustOverride Function UnblockPermissions_Implementation(requestId As String, PermissionSerialNumbers() As String) As GWSDTACommon.PermissionError()

#End Region

	''' <summary>
	''' Stores the session used by every operation and the proxy kept for subclasses.
	''' </summary>
	Public Sub New(session As Session, proxy As ApplicationProxy)
		_Session = session
		_proxy = proxy
	End Sub

	Protected ReadOnly Property Session As Session
		Get
			Return _Session
		End Get
	End Property


#Region "ErrorCodeEnum"

	''' <summary>
	''' The numeric values are sent to clients as error codes through ErrorInformation, with 0
	''' meaning success; changing a value changes what callers receive.
	''' </summary>
	Protected Enum ErrorCodeEnum
		OK = 0
		UndefinedError = 10
		NotSupportedFeature = 11
		InvalidTicketItemsCount = 12
		IdentificationNotSupported = 13
		InvalidLinkDepth = 14
		QuantityValueNotSupported = 15
		QuantityUnitNotSupported = 16
		PackageOrderItemNotSupported = 17
		PublishedTicketNotFound = 18
		PublishedPropertyIsMissing = 19
		NoItemFoundWithPermissionId = 20
		NoItemFoundWithReservationId = 21
		NoItemFoundWithId = 22
		OrderItemAlreadyCancelled = 23
		TicketItemAlreadyCancelled = 24
		CanceledQuantityTooHigh = 25
		SubItemCanNotbeCancelled = 26
		InvalidSubQuantity = 27
		TicketItemsAreMissing = 28
		TicketConsumptionNotFound = 29
		TicketItemAlreadyProduced = 30
	End Enum

#End Region

	Protected Function GetErrorInfo(errorCode As ErrorCodeEnum) As GWSDTACommon.ErrorInformation
		Return GetErrorInfo(errorCode, "")
	End Function


	''' <summary>
	''' OK returns code 0 with the message OK and ignores id. Other codes get a fixed message, with
	''' UndefinedError and unlisted codes falling to the generic one. A non-empty id is appended
	''' through MessageBuilder as code='id'.
	''' </summary>
	Protected Function GetErrorInfo(errorCode As ErrorCodeEnum, id As String) As GWSDTACommon.ErrorInformation
		Dim message As String
		Select Case errorCode

			Case ErrorCodeEnum.OK
				Return New GWSDTACommon.ErrorInformation(0, "OK")

			Case ErrorCodeEnum.NotSupportedFeature
				message = "This feature is not supported"
			Case ErrorCodeEnum.InvalidTicketItemsCount
				message = "Invalid ticket items count"
			Case ErrorCodeEnum.IdentificationNotSupported
				message = "Identification is missing or not supported"
			Case ErrorCodeEnum.QuantityValueNotSupported
				message = "Quantity value is not supported"
			Case ErrorCodeEnum.QuantityUnitNotSupported
				message = "Quantity unit is not supported"
			Case ErrorCodeEnum.InvalidLinkDepth
				message = "Invalid link depth"
			Case ErrorCodeEnum.PackageOrderItemNotSupported
				message = "PackageOrderItem is not supported"
			Case ErrorCodeEnum.PublishedTicketNotFound
				message = "PublishedTicket is not found"
			Case ErrorCodeEnum.PublishedPropertyIsMissing
				message = "PublishedProperty is not found"
			Case ErrorCodeEnum.NoItemFoundWithPermissionId
				message = "No item found with the given permission id"
			Case ErrorCodeEnum.NoItemFoundWithId
				message = "No item found with the given id"
			Case ErrorCodeEnum.NoItemFoundWithReservationId
				message = "No item found with the given reservation number"
			Case ErrorCodeEnum.OrderItemAlreadyCancelled
				message = "OrderItem is already cancelled"
			Case ErrorCodeEnum.TicketItemAlreadyCancelled
				message = "TicketItem is already cancelled"
			Case ErrorCodeEnum.CanceledQuantityTooHigh
				message = "Canceled quantity is too high"
			Case ErrorCodeEnum.SubItemCanNotbeCancelled
				message = "Sub item can not be cancelled separately"
			Case ErrorCodeEnum.InvalidSubQuantity
				message = "Invalid sub-quantity for the given main quantity"
			Case ErrorCodeEnum.TicketItemsAreMissing
				message = "Ticket items list is null or empty"
			Case ErrorCodeEnum.TicketConsumptionNotFound
				message = "Ticket consumption could not be found"
			Case ErrorCodeEnum.TicketItemAlreadyProduced
				message = "Ticket already produced"
			Case Else
				message = "Undefined error message"

		End Select

		If Not String.IsNullOrEmpty(id) Then
			message = New MessageBuilder(message, String.Format("code='{0}'", id)).ToString
		End If

		Return New GWSDTACommon.ErrorInformation(errorCode, message)
	End Function


	''' <summary>
	''' Confirmations show the partner's anonymous contact as an empty contact id.
	''' </summary>
	Private Function GetContactId(contactId As String) As String
		If contactId = Session.Partner.Anonymous_ContactID.Value Then
			Return String.Empty
		Else
			Return contactId
		End If
	End Function


	''' <summary>
	''' Turns one incoming contact into a persistence contact and decides, at construction, whether
	''' it reuses a contact already seen in the same request, creates a new one or updates an
	''' existing one. Only wrappers that create or update are added to the shared list, and
	''' PersistBooking stores exactly those. Addresses and attributes are kept aside and written
	''' after the contact.
	''' </summary>
	Private Class ContactWrapper
		Private _contactId As String
		Private _contact As GContact = Nothing
		Private _addresses As List(Of GAddress)
		Private _attributes As List(Of GContactAttribute)
		Private _action As EAction

		Private Enum EAction
			EUpdateContact = 1
			ECreateContact = 2
		End Enum

		''' <summary>
		''' No contact means the partner's anonymous contact, with nothing to store. A contact equal
		''' to one already in the list reuses its id. Otherwise, a missing external id or one
		''' matching no stored contact gets a new id from the Synchronizer and is created. A
		''' matching stored contact is updated and flagged UpdateNeeded.
		''' </summary>
		Public Sub New(contact As GWSDTACommon.Contact, session As Session, ByRef wrappers As List(Of ContactWrapper))

			If IsNothing(contact) Then
				_contactId = session.Partner.Anonymous_ContactID.Value
				Return
			End If

			_contact = GetNewContact(contact, session.Partner)

			' The list is checked before the database, so a contact repeated on the order and on
			' several tickets is created once and shares one id.
			Dim id As String = FindIdInList(_contact, wrappers)
			If id <> "" Then
				_contactId = id
				Return
			End If

			If _contact.ContactID.Value = "" OrElse Not IsContactExists(_contact, session.Database) Then
				_contact.ContactID.Value = Synchronizer.GetNewContactId(session.Partner.CompanyCode, session.Partner.CashDeskCode, session.Database, session.Logger)
				_contactId = _contact.ContactID.Value
				_action = EAction.ECreateContact
				_contact.UpdateNeeded.Value = False
				wrappers.Add(Me)
			Else
				_contactId = _contact.ContactID.Value
				_action = EAction.EUpdateContact
				_contact.UpdateNeeded.Value = True
				wrappers.Add(Me)
			End If
		End Sub

		Public ReadOnly Property ContactId As String
			Get
				Return _contactId
			End Get
		End Property

		''' <summary>
		''' Only B2C contacts carry a photo; anonymous and other contacts yield Nothing.
		''' </summary>
		Public ReadOnly Property Photo As Byte()
			Get
				If Not IsNothing(_contact) AndAlso TypeOf (_contact) Is GB2CContact Then
					Return DirectCast(_contact, GB2CContact).Photo
				End If
				Return Nothing
			End Get
		End Property

		''' <summary>
		''' Writes the contact according to its action. An update replaces the contact row and then
		''' deletes and re-adds all its addresses and attributes; a create adds the contact and then
		''' its addresses and attributes. Each step runs only if the previous one succeeded. A
		''' wrapper with no action returns False, but only wrappers with an action are put in the
		''' list.
		''' </summary>
		Public Function Store(db As Database) As Boolean

			Select Case _action
				Case EAction.EUpdateContact
					Store = db.UpdateContactData(_contact, False)
					If Store Then
						Store = db.DeleteContactAddresses(_contact, False)
					End If
					If Store Then
						Store = db.DeletContactAttributes(_contact, False)
					End If
					If Store Then
						Store = StoreAddresses(db)
					End If
					If Store Then
						Store = StoreAttributes(db)
					End If
				Case EAction.ECreateContact
					Store = db.AddNewContact(_contact, False)
					If Store Then
						Store = StoreAddresses(db)
					End If
					If Store Then
						Store = StoreAttributes(db)
					End If
			End Select
			Return Store
		End Function

		''' <summary>
		''' The owner keys are stamped at store time because the contact id may have been generated
		''' after GetNewContact built the addresses.
		''' </summary>
		Private Function StoreAddresses(db As Database) As Boolean

			If Not IsNothing(_addresses) Then
				For Each address As GAddress In _addresses
					address.Contact_CompanyCode.Value = _contact.CompanyCode.Value
					address.Contact_ContactID.Value = _contact.ContactID.Value
					If Not db.AddNewAddress(address, False) Then
						Return False
					End If
				Next
			End If
			Return True
		End Function

		''' <summary>
		''' Stamps the owner keys on contact attributes in the same way StoreAddresses does for
		''' addresses.
		''' </summary>
		Private Function StoreAttributes(db As Database) As Boolean
			If Not IsNothing(_attributes) Then
				For Each attribute As GContactAttribute In _attributes
					attribute.Contact_CompanyCode.Value = _contact.CompanyCode.Value
					attribute.Contact_ContactID.Value = _contact.ContactID.Value
					If Not db.AddNewContactAttribute(attribute, False) Then
						Return False
					End If
				Next
			End If
			Return True
		End Function

		''' <summary>
		''' Looks up the stored contact by company code and id. When both sides carry a
		''' GUID-formatted contact id, only those ids are compared. Otherwise the name is compared
		''' for matching contact kinds: Name for B2B and group contacts, LastName for B2C. Any other
		''' pairing counts as not existing, which makes the constructor create a new contact with a
		''' new id.
		''' </summary>
		Private Function IsContactExists(contact As GContact, db As Database) As Boolean
			Dim dbContact As GContact = db.RetieveContact(contact.CompanyCode.Value, contact.ContactID.Value)
			If dbContact Is Nothing Then Return False

			Dim parsedGuid As Guid
			If Not String.IsNullOrEmpty(dbContact.DTAContactID.Value) And Guid.TryParse(dbContact.DTAContactID.Value, parsedGuid) And Not String.IsNullOrEmpty(contact.DTAContactID.Value) And Guid.TryParse(contact.DTAContactID.Value, parsedGuid) Then
				Return dbContact.DTAContactID.Value = contact.DTAContactID.Value
			End If
			Dim result As Boolean = False
			If TypeOf dbContact Is GB2BContact AndAlso TypeOf contact Is GB2BContact Then
				result = DirectCast(contact, GB2BContact).Name.Value = DirectCast(dbContact, GB2BContact).Name.Value
			ElseIf TypeOf dbContact Is GGroupContact AndAlso TypeOf contact Is GGroupContact Then
				result = DirectCast(contact, GGroupContact).Name.Value = DirectCast(dbContact, GGroupContact).Name.Value
			ElseIf TypeOf dbContact Is GB2CContact AndAlso TypeOf contact Is GB2CContact Then
				result = DirectCast(contact, GB2CContact).LastName.Value = DirectCast(dbContact, GB2CContact).LastName.Value
			End If
			Return result
		End Function

		''' <summary>
		''' Returns the id of the first equal contact in the list, or an empty string, which the
		''' constructor treats as not found.
		''' </summary>
		Private Function FindIdInList(contact As GContact, list As List(Of ContactWrapper)) As String
			For Each wrapper As ContactWrapper In list
				If IsContactEquals(contact, wrapper._contact) Then
					Return wrapper._contact.ContactID.Value
				End If
			Next wrapper
			Return ""
		End Function

		''' <summary>
		''' Contacts of different runtime types never match. If both carry a GUID-formatted contact
		''' id, those decide. Otherwise, if the first contact has an external id, the ids must be
		''' equal. In the remaining case each listed field must be equal for the contact kind.
		''' </summary>
		Private Function IsContactEquals(contactA As GContact, contactB As GContact) As Boolean

			If contactA.GetType IsNot contactB.GetType Then Return False

			Dim parsedGuid As Guid
			If Not String.IsNullOrEmpty(contactA.DTAContactID.Value) And Guid.TryParse(contactA.DTAContactID.Value, parsedGuid) And Not String.IsNullOrEmpty(contactB.DTAContactID.Value) And Guid.TryParse(contactB.DTAContactID.Value, parsedGuid) Then
				Return contactA.DTAContactID.Value = contactB.DTAContactID.Value
			ElseIf contactA.ContactID.Value <> "" Then
				Return contactA.ContactID.Value = contactB.ContactID.Value

			ElseIf TypeOf contactA Is GB2BContact Then
				Dim b2bContactB As GB2BContact = DirectCast(contactB, GB2BContact)
				Dim b2bContactA As GB2BContact = DirectCast(contactA, GB2BContact)
				Return (b2bContactA.Name.Value = b2bContactB.Name.Value AndAlso
					b2bContactA.Description.Value = b2bContactB.Description.Value AndAlso
					b2bContactA.AdditionalName.Value = b2bContactB.AdditionalName.Value AndAlso
					b2bContactA.Iban.Value = b2bContactB.Iban.Value AndAlso
					b2bContactA.Unique_Id.Value = b2bContactB.Unique_Id.Value)

			ElseIf TypeOf contactA Is GGroupContact Then
				Dim groupContactB As GGroupContact = DirectCast(contactB, GGroupContact)
				Dim groupContactA As GGroupContact = DirectCast(contactA, GGroupContact)
				Return (groupContactA.Name.Value = groupContactB.Name.Value AndAlso
					groupContactA.Description.Value = groupContactB.Description.Value)
			Else
				Dim b2cContactB As GB2CContact = DirectCast(contactB, GB2CContact)
				Dim b2cContactA As GB2CContact = DirectCast(_contact, GB2CContact)
				Return (b2cContactA.Title.Value = b2cContactB.Title.Value AndAlso
					b2cContactA.FirstName.Value = b2cContactB.FirstName.Value AndAlso
					b2cContactA.MiddleName.Value = b2cContactB.MiddleName.Value AndAlso
					b2cContactA.LastName.Value = b2cContactB.LastName.Value AndAlso
					b2cContactA.BirthDate.IsEgalTo(b2cContactB.BirthDate) AndAlso
					b2cContactA.Gender = b2cContactB.Gender AndAlso
					b2cContactA.Nationality.Value = b2cContactB.Nationality.Value AndAlso
					b2cContactA.AcceptsMailing.Value = b2cContactB.AcceptsMailing.Value AndAlso
					b2cContactA.Abbreviation.Value = b2cContactB.Abbreviation.Value AndAlso
					b2cContactA.Salutation.Value = b2cContactB.Salutation.Value AndAlso
					b2cContactA.Phone.Value = b2cContactB.Phone.Value AndAlso
					b2cContactA.MobilePhone.Value = b2cContactB.MobilePhone.Value AndAlso
					b2cContactA.Fax.Value = b2cContactB.Fax.Value AndAlso
					b2cContactA.EMail.Value = b2cContactB.EMail.Value AndAlso
					b2cContactA.Website.Value = b2cContactB.Website.Value)
			End If

		End Function

		''' <summary>
		''' Builds a B2C, group or B2B persistence contact from the exact incoming type, then fills
		''' the shared fields. ContactID takes the external contact id and DTAContactID takes the
		''' incoming Id; these are the two values that the equality and existence checks rely on.
		''' Addresses and attributes are collected into the wrapper's lists, and attributes with an
		''' empty key are dropped.
		''' </summary>
		Private Function GetNewContact(contact As GWSDTACommon.Contact, partner As GPartner) As GContact

			Dim pContact As GContact = Nothing
			If contact.GetType() Is GetType(GWSDTACommon.B2CContact) Then
				pContact = New GB2CContact
				With DirectCast(pContact, GB2CContact)
					Dim wcontact As GWSDTACommon.B2CContact = DirectCast(contact, GWSDTACommon.B2CContact)
					.Title.Value = wcontact.Title
					.FirstName.Value = wcontact.FirstName
					.MiddleName.Value = wcontact.MiddleName
					.LastName.Value = wcontact.LastName
					.AdditionalFirstName.Value = wcontact.AdditionalFirstName
					.AdditionalLastName.Value = wcontact.AdditionalLastName
					.Gender = GetGender(wcontact.Gender, wcontact.GenderSpecified)
					.Nationality.Value = wcontact.Nationality.ToString
					.AcceptsMailing.Value = wcontact.AcceptsMailing
					If wcontact.BirthDateSpecified Then
						.BirthDate.Value = wcontact.BirthDate
					End If
					If Not IsNothing(wcontact.Photo) Then
						.Photo = wcontact.Photo.Data
					End If
					.ClientCode.Value = ""
					.UpdateNeeded.Value = False
				End With
			ElseIf contact.GetType() Is GetType(GWSDTACommon.GroupContact) Then
				pContact = New GGroupContact
				With DirectCast(pContact, GGroupContact)
					Dim wcontact As GWSDTACommon.GroupContact = DirectCast(contact, GWSDTACommon.GroupContact)
					.Name.Value = wcontact.Name
					.Description.Value = wcontact.Description
				End With
			ElseIf contact.GetType() Is GetType(GWSDTACommon.B2BContact) Then
				pContact = New GB2BContact
				With DirectCast(pContact, GB2BContact)
					Dim wcontact As GWSDTACommon.B2BContact = DirectCast(contact, GWSDTACommon.B2BContact)
					.Name.Value = wcontact.Name
					.Description.Value = wcontact.Description
					.AdditionalName.Value = wcontact.AdditionalName
					.Iban.Value = wcontact.Iban
					.Unique_Id.Value = wcontact.UID
					.ContractCustomer_CompanyCode.Value = ""
					.ContractCustomer_Code.Value = ""
					.UpdateNeeded.Value = False
				End With
			End If

			With pContact
				.CompanyCode.Value = partner.CompanyCode.Value
				.ContactID.Value = contact.externalContactId
				.Abbreviation.Value = contact.Abbreviation
				.Salutation.Value = contact.Salutation
				.Phone.Value = contact.Phone
				.MobilePhone.Value = contact.MobilePhone
				.Fax.Value = contact.Fax
				.EMail.Value = contact.Email
				.Website.Value = contact.WebSite
				.DTAContactID.Value = contact.Id
				If Not contact.Addresses Is Nothing Then
					_addresses = New List(Of GAddress)
					For Each address As GWSDTACommon.Address In contact.Addresses
						_addresses.Add(GetNewAddress(address))
					Next
				End If
				If Not contact.Attributes Is Nothing Then
					_attributes = New List(Of GContactAttribute)
					For Each attribute As GWSDTACommon.ContactAttribute In contact.Attributes
						If Not String.IsNullOrEmpty(attribute.AttributeKey) Then
							_attributes.Add(GetNewAttribute(attribute))
						End If
					Next
				End If
			End With

			Return pContact
		End Function

		''' <summary>
		''' Copies the position and the address lines; the country code is stored as its string
		''' form.
		''' </summary>
		Private Function GetNewAddress(address As GWSDTACommon.Address) As GAddress
			Dim newAddress As New GAddress With {.Position = address.Position}
			newAddress.FirstAddress.Value = address.Address1stLine
			newAddress.SecondAddress.Value = address.Address2ndLine
			newAddress.ThirdAddress.Value = address.Address3rdLine
			newAddress.FourthAddress.Value = address.Address4thLine
			newAddress.City.Value = address.City
			newAddress.PostalCode.Value = address.ZipCode
			newAddress.Region.Value = address.RegionName
			newAddress.Country.Value = address.CountryCode.ToString()
			Return newAddress
		End Function

		Private Function GetNewAttribute(attribute As GWSDTACommon.ContactAttribute) As GContactAttribute
			Dim newAttribute As New GContactAttribute
			newAttribute.AKey.Value = attribute.AttributeKey
			newAttribute.StringValue.Value = attribute.AttributeValue
			Return newAttribute
		End Function

		''' <summary>
		''' An unspecified gender maps to NONE; a specified value other than female or male returns
		''' the enum's default value.
		''' </summary>
		Private Function GetGender(gender As GWSDTACommon.GenderTypeEnum, genderSpecified As Boolean) As GDta.GDeclaration.EGender
			If Not genderSpecified Then Return EGender.NONE
			Select Case gender
				Case GWSDTACommon.GenderTypeEnum.Female
					Return EGender.FEMALE
				Case GWSDTACommon.GenderTypeEnum.Male
					Return EGender.MALE
				Case Else
					Return Nothing
			End Select
		End Function

		''' <summary>
		''' Returns the photo bytes of a B2C contact that has a photo, otherwise Nothing.
		''' </summary>
		Private Function GetPhoto(contact As GWSDTACommon.Contact) As Byte()
			If contact.GetType() Is GetType(GWSDTACommon.B2CContact) AndAlso Not IsNothing(DirectCast(contact, GWSDTACommon.B2CContact).Photo) Then
				Return DirectCast(contact, GWSDTACommon.B2CContact).Photo.Data
			End If
			Return Nothing
		End Function
	End Class
End Class

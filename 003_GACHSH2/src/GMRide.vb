' Builds ride histories and counter snapshots from handshake inquiries. Each public method fills a
' GHS2Request, sends it and reads the answer; for rides it then walks the answer's nested inquiry,
' ticket, permission and transaction lists. Each transaction that is kept goes to AddView, which
' checks it against a GRideFilter and inserts a GRideView into the result in ride-date order.
' GetRideHistory serves one card with one filter and keeps every transaction. GetRideForInvoicing
' serves many filters indexed by permission id and keeps only the entry transactions chosen by the
' invoicing mode. GetCounters turns the counter answer into CounterView items filtered by type
' flags.
Option Strict On
Option Explicit On

Imports GSDControl
Imports GBasic
Imports GData
Imports GKDLibCS.Coding
Imports GHandShake

Friend Class GMRide

    Private m_AC As GAccessControlHSH2

    ''' <summary>
    ''' Recreated at the start of every GetRideHistory call.
    ''' </summary>
    Private Perm_Credit As Hashtable

    ''' <summary>
    ''' Timeout in milliseconds (60 seconds) passed to Request.Send by both ride queries;
    ''' GetCounters calls Send without one.
    ''' </summary>
    Private Const GET_RIDE_TIME_OUT As Integer = 60 * 1000

    ''' <summary>
    ''' Message ids passed to GGlobal.MMessage.FindMessage to get the entry or exit text of a ride.
    ''' </summary>
    Private Enum ELabel
        EEntry = 1
        EExit = 2
    End Enum

    Public Sub New(ByVal AccessControl As GAccessControlHSH2)
        m_AC = AccessControl
    End Sub

    ''' <summary>
    ''' Sends one transaction inquiry for the filter's card over the date range and turns the whole
    ''' answer into views. Erroneous transactions are requested only when IncludeErroneous is set.
    ''' The result is Nothing when sending fails or no answer comes back. Otherwise GetAllRides
    ''' fills views, which may end up empty.
    ''' </summary>
    Public Function GetRideHistory(ByVal CompanyCode As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal RideFilter As GSDControl.GRideFilter, ByVal IncludeErroneous As Boolean) As GSDControl.GCollectionGRideView
        Dim Request As New GHS2Request(CompanyCode)
        Dim views As New GSDControl.GCollectionGRideView
        Perm_Credit = New Hashtable
        Dim utid As String = GHandShake.GGlobal.MakeUTID(RideFilter.CardSerialNumber)
        Dim codage As GHandShake.GGlobal.EACHS2Coding = GHandShake.GGlobal.MakeCoding(RideFilter.CardSerialNumber)
        ' An empty PermissionId is sent as Nothing rather than as an empty string.
        Dim UPId As String = If(RideFilter.PermissionId = "", Nothing, RideFilter.PermissionId)
        Dim InquiryOption As GHandShake.GGlobal.EACHS2InquiryOption = GHandShake.GGlobal.EACHS2InquiryOption.eiolast Or GHandShake.GGlobal.EACHS2InquiryOption.eiopermissions Or GHandShake.GGlobal.EACHS2InquiryOption.eioticket Or GHandShake.GGlobal.EACHS2InquiryOption.eiotransaction Or GHandShake.GGlobal.EACHS2InquiryOption.eiogate
        If IncludeErroneous Then InquiryOption = InquiryOption Or GHandShake.GGlobal.EACHS2InquiryOption.eioerrors

        Request.AddInquiryTransactions(codage, utid, InquiryOption, New GBasic.GBDate(StartDate), New GBasic.GBDate(EndDate), UPId)

        Dim ret As Boolean = Request.Send(GET_RIDE_TIME_OUT)
        Dim answer As GHandShake.GHSHData = Request.GetAnswer()
        If ret AndAlso answer IsNot Nothing AndAlso GetAllRides(CompanyCode, RideFilter, answer, views) Then
            Return views
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Walks the answer like GetRidesWithUpid, except that each permission's UPId is first mapped
    ''' through Upids to the key used in FilterIndex.
    ''' </summary>
    Private Function GetRides(ByVal CompanyCode As String, ByVal FilterIndex As Hashtable, _
                                    ByVal Upids As GCollectionString, _
                                    ByVal TransactionData As GHandShake.GHSHData, _
                                    ByVal Mode As GSDControl.IRide.RideForInvoicingModeEnum, _
                                    ByRef RideViews As GSDControl.GCollectionGRideView) As Boolean
        Dim Inquiry As GHandShake.GInquiry
        Dim Ticket As GHandShake.GTicket
        Dim Permiss As GHandShake.GPermission

        Inquiry = TransactionData.GetFirstInquiry
        While Not Inquiry Is Nothing
            Ticket = Inquiry.GetFirstTicket
            While Not Ticket Is Nothing
                Permiss = Ticket.GetFirstPermission
                While Not Permiss Is Nothing
                    Dim Transac As GHandShake.GTransaction

                    Transac = Permiss.GetFirstTransaction
                    While Not Transac Is Nothing
                        ' In gate-counting mode, only the first FirstEntry transaction of each
                        ' permission becomes a view. In any other mode, every FirstDayEntry
                        ' transaction does.
                        If Mode = IRide.RideForInvoicingModeEnum.EUseEntryWithinGateCounting Then
                            If Transac.Venue.FirstEntry Then
                                AddView(CompanyCode, Transac, CType(FilterIndex(Upids.Item(Permiss.UPId)), GRideFilter), Permiss, RideViews)
                                ' Exit While leaves only the innermost transaction loop, so the
                                ' walk goes on with the next permission.
                                Exit While
                            End If
                        Else
                            If Transac.Venue.FirstDayEntry Then
                                AddView(CompanyCode, Transac, CType(FilterIndex(Upids.Item(Permiss.UPId)), GRideFilter), Permiss, RideViews)
                            End If
                        End If
                        Transac = Permiss.GetNextTransaction()
                    End While
                    Permiss = Ticket.GetNextPermission()
                End While
                Ticket = Inquiry.GetNextTicket()
            End While
            Inquiry = TransactionData.GetNextInquiry
        End While
    End Function

    ''' <summary>
    ''' Starts the view from the filter's values and goes on only when the filter's PermissionId
    ''' equals the permission's UPId; otherwise nothing is added. The permission's TS properties can
    ''' then reject the transaction or overwrite the price group, ticket code and usage. The
    ''' transaction supplies the date, location, operation, amounts and error text. Any exception
    ''' while reading the properties drops the view silently.
    ''' </summary>
    Private Sub AddView(ByVal CompanyCode As String, ByVal Transac As GHandShake.GTransaction, ByVal Filter As GRideFilter, ByVal Perm As GHandShake.GPermission, ByVal RideViews As GSDControl.GCollectionGRideView)
        Dim View As New GSDControl.GRideView(), G7Data As New GSDControl.GACHS2G7Data

        View.PriceGroupCode = Filter.PriceGroupCode
        View.TicketCode = Filter.TicketCode
        View.Usage = Filter.Usage
        View.Voucher = Filter.Voucher
        View.PermissionId = Filter.PermissionId

        If Filter.PermissionId = Perm.UPId Then
            Try
                Dim TSProperty As GHandShake.GTSProperty = Perm.GetFirstTSProperty
                While Not TSProperty Is Nothing
                    Dim ttype As String = TSProperty.TType
                    If ttype = "Price_Group" Then
                        ' A filter price group that is set and differs from the permission's
                        ' rejects the transaction; an empty filter price group accepts any.
                        If Filter.PriceGroupCode IsNot Nothing AndAlso Filter.PriceGroupCode <> "" _
                                    AndAlso Filter.PriceGroupCode <> TSProperty.Id Then
                            Exit Sub
                        End If
                        View.PriceGroupCode = TSProperty.Id
                    ElseIf ttype = "Product" Then
                        ' A product id is a three-character ticket code followed by the usage, so
                        ' "ABC7" gives code "ABC" and usage 7. An id shorter than three characters
                        ' throws, and the Catch below then drops the view.
                        Dim usage As Short = CShort(TSProperty.Id.Substring(3))
                        Dim tcode As String = TSProperty.Id.Substring(0, 3)
                        ' An empty filter ticket code or a zero filter usage matches anything.
                        If (Not String.IsNullOrEmpty(Filter.TicketCode) AndAlso Filter.TicketCode <> tcode) OrElse _
                            (Filter.Usage <> 0 AndAlso Filter.Usage <> usage) Then
                            Exit Sub
                        End If
                        View.TicketCode = tcode
                        View.Usage = usage
                    End If
                    TSProperty = Perm.GetNextTSProperty
                End While
            Catch ex As Exception
                Exit Sub
            End Try


            View.CardSerialNumber = Filter.CardSerialNumber

            View.CompanyCode = CompanyCode
            View.PriceGroupCompanyCode = Filter.PriceGroupCompanyCode
            View.RideDate = Transac.DDate.Value
            View.TicketCompanyCode = Filter.TicketCompanyCode

            ' The location reads "area:gate:checkpoint", built from the transaction's names.
            View.Location = Transac.Area.Name & ":" & Transac.Gate.Name & ":" & Transac.Checkpoint.Name
            If Transac.Venue.Entry Then
                View.Operation = GGlobal.MMessage.FindMessage(2, ELabel.EEntry)
            Else
                View.Operation = GGlobal.MMessage.FindMessage(2, ELabel.EExit)
            End If

            ' A negative used value is shown as "--"; the remaining value below is handled the
            ' same way.
            If Transac.UsedValue >= 0 Then
                View.DebitCredit = Transac.UsedValue.ToString()
            Else
                View.DebitCredit = "--"
            End If

            ' A non-zero status is translated to text, and when no message exists for it the
            ' transaction is left out entirely. Status 0 gives an empty error text.
            If Transac.Status <> 0 Then
                View.ErrorStatus = GGlobal.MMessage.FindMessage(3, Transac.Status)
                If String.IsNullOrEmpty(View.ErrorStatus) Then
                    Exit Sub
                End If
            Else
                View.ErrorStatus = String.Empty
            End If

            If Transac.CurrentValue >= 0 Then
                View.Remaining = Transac.CurrentValue.ToString()
            Else
                View.Remaining = "--"
            End If

            ' Keeps RideViews sorted by ascending RideDate. The loop runs over 1-based positions,
            ' finds the first view with a later date and inserts the new view at that position; a
            ' view later than all others is appended. With 10:00 and 12:00 already present, an
            ' 11:00 ride stops at X = 2 and lands between them. A ride equal to an existing date
            ' goes after it.
            Dim X As Integer
            For X = 1 To RideViews.Count
                If View.RideDate < RideViews(X).RideDate Then
                    RideViews.Add(View, Nothing, X, Nothing)
                    Exit Sub
                End If
            Next
            RideViews.Add(View, Nothing, Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Builds one request holding an inquiry per filter and sends it. Each permission in the answer
    ''' is matched to its filter by UPId before its transactions become views. Returns Nothing when
    ''' sending fails or no answer arrives.
    ''' </summary>
    Public Function GetRideForInvoicing(ByVal CompanyCode As String, _
                                        ByVal StartDate As Date, _
                                        ByVal EndDate As Date, _
                                        ByVal Mode As GSDControl.IRide.RideForInvoicingModeEnum, _
                                        ByVal RideFilters As GSDControl.GCollectionGRideFilter) As GSDControl.GCollectionGRideView

        Dim Views As New GSDControl.GCollectionGRideView()
        Dim ret As Boolean

        Dim filters As New Hashtable
        ' Filters are indexed by PermissionId. Hashtable.Add throws on a repeated or Nothing id,
        ' so each filter must name a distinct permission.
        For Each TicketFilter As GSDControl.GRideFilter In RideFilters
            filters.Add(TicketFilter.PermissionId, TicketFilter)
        Next

        Dim Request As GSDControl.GHS2Request = MakePermissionUsageRequest(CompanyCode, RideFilters, StartDate, EndDate)
        ret = Request.Send(GET_RIDE_TIME_OUT)
        Dim answer As GHandShake.GHSHData = Request.GetAnswer()

        ret = ret AndAlso (answer IsNot Nothing)
        If ret Then
            GetRidesWithUpid(CompanyCode, filters, answer, Mode, Views)
        Else
            Return Nothing
        End If

        'Construction du résultat.
        If ret Then
            Return Views
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Each filter adds an inquiry on its own card and permission over the shared date range. Error
    ''' transactions are not requested. PermissionId is passed as given, not turned into Nothing
    ''' when empty as in GetRideHistory.
    ''' </summary>
    Private Function MakePermissionUsageRequest(ByVal CompanyCode As String, ByVal RideFilters As GSDControl.GCollectionGRideFilter, ByVal StartDate As Date, ByVal EndDate As Date) As GSDControl.GHS2Request
        Dim Request As New GSDControl.GHS2Request(CompanyCode)

        For Each TicketFilter As GSDControl.GRideFilter In RideFilters
            Dim Utid As String = GHandShake.GGlobal.MakeUTID(TicketFilter.CardSerialNumber)
            Dim Codage As GHandShake.GGlobal.EACHS2Coding = GHandShake.GGlobal.MakeCoding(TicketFilter.CardSerialNumber)

            Request.AddInquiryTransactions(Codage, Utid, GHandShake.GGlobal.EACHS2InquiryOption.eiolast Or GHandShake.GGlobal.EACHS2InquiryOption.eiopermissions Or GHandShake.GGlobal.EACHS2InquiryOption.eioticket Or GHandShake.GGlobal.EACHS2InquiryOption.eiotransaction Or GHandShake.GGlobal.EACHS2InquiryOption.eiogate, New GBasic.GBDate(StartDate), New GBasic.GBDate(EndDate), TicketFilter.PermissionId)
        Next
        Return Request
    End Function

    ''' <summary>
    ''' Looks up each permission's filter directly by its UPId, then keeps transactions by the same
    ''' mode rule as GetRides.
    ''' </summary>
    Private Function GetRidesWithUpid(ByVal CompanyCode As String, _
                                            ByVal FilterIndex As Hashtable, _
                                            ByVal TransactionData As GHandShake.GHSHData, _
                                            ByVal Mode As GSDControl.IRide.RideForInvoicingModeEnum, _
                                            ByRef RideViews As GSDControl.GCollectionGRideView) As Boolean
        Dim Inquiry As GHandShake.GInquiry
        Dim Ticket As GHandShake.GTicket
        Dim Permiss As GHandShake.GPermission

        Inquiry = TransactionData.GetFirstInquiry
        While Not Inquiry Is Nothing
            Ticket = Inquiry.GetFirstTicket
            While Not Ticket Is Nothing
                Permiss = Ticket.GetFirstPermission
                While Not Permiss Is Nothing
                    Dim Transac As GHandShake.GTransaction

                    Transac = Permiss.GetFirstTransaction
                    While Not Transac Is Nothing
                        If Mode = IRide.RideForInvoicingModeEnum.EUseEntryWithinGateCounting Then
                            If Transac.Venue.FirstEntry Then
                                AddView(CompanyCode, Transac, CType(FilterIndex(Permiss.UPId), GRideFilter), Permiss, RideViews)
                                Exit While
                            End If
                        Else
                            If Transac.Venue.FirstDayEntry Then
                                AddView(CompanyCode, Transac, CType(FilterIndex(Permiss.UPId), GRideFilter), Permiss, RideViews)
                            End If
                        End If
                        Transac = Permiss.GetNextTransaction()
                    End While
                    Permiss = Ticket.GetNextPermission()
                End While
                Ticket = Inquiry.GetNextTicket()
            End While
            Inquiry = TransactionData.GetNextInquiry
        End While
    End Function

    ''' <summary>
    ''' Keeps every transaction of every permission, whatever its Venue flags. Setting
    ''' RideFilter.PermissionId to the current UPId makes the permission check in AddView pass each
    ''' time, while the price group and product checks still apply. The caller's filter object ends
    ''' up holding the last UPId seen. Always returns True.
    ''' </summary>
    Private Function GetAllRides(ByVal CompanyCode As String, ByVal RideFilter As GSDControl.GRideFilter, _
                                 ByVal TransactionData As GHandShake.GHSHData, _
                                 ByRef RideViews As GSDControl.GCollectionGRideView) As Boolean
        Dim Inquiry As GHandShake.GInquiry
        Dim Ticket As GHandShake.GTicket
        Dim Permiss As GHandShake.GPermission

        Inquiry = TransactionData.GetFirstInquiry
        While Not Inquiry Is Nothing
            Ticket = Inquiry.GetFirstTicket
            While Not Ticket Is Nothing
                Permiss = Ticket.GetFirstPermission
                While Not Permiss Is Nothing
                    Dim Transac As GHandShake.GTransaction = Permiss.GetFirstTransaction()
                    While Transac IsNot Nothing
                        RideFilter.PermissionId = Permiss.UPId
                        AddView(CompanyCode, Transac, RideFilter, Permiss,
                                               RideViews)
                        Transac = Permiss.GetNextTransaction()
                    End While
                    Permiss = Ticket.GetNextPermission()
                End While
                Ticket = Inquiry.GetNextTicket()
            End While
            Inquiry = TransactionData.GetNextInquiry
        End While
        Return True
    End Function

    ''' <summary>
    ''' Asks for counters once, adding threshold counters to the inquiry only when the flags request
    ''' them. Returns Nothing when sending fails or no answer comes back; otherwise returns an array
    ''' of the views kept.
    ''' </summary>
    Public Function GetCounters(ByVal CompanyCode As String, ByVal flags As GSDControl.CounterTypeEnum) As GSDControl.CounterView()
        Dim request As New GSDControl.GHS2Request(CompanyCode)
        Dim countersById As Dictionary(Of Integer, GSDControl.CounterView)
        Dim views() As CounterView
        Dim InquiryOption As GHandShake.GGlobal.EACHS2InquiryOption = GHandShake.GGlobal.EACHS2InquiryOption.eiocounter
        If (flags And CounterTypeEnum.EThresholdCounter) = CounterTypeEnum.EThresholdCounter Then
            InquiryOption = InquiryOption Or GHandShake.GGlobal.EACHS2InquiryOption.eiothresold
        End If
        request.AddInquiryCounter(InquiryOption)
        If request.Send() = False Then
            Return Nothing
        End If
        Dim answer As GHandShake.GHSHData = request.GetAnswer()
        If answer Is Nothing Then
            Return Nothing
        End If
        countersById = New Dictionary(Of Integer, CounterView)
        For Each counter As GHandShake.GCounter In answer.GetCounters()
            ' Once a view for a counter id is stored, later counters with that id are ignored, so
            ' the first stored view wins.
            If countersById.ContainsKey(counter.Id) = False Then
                Dim view As New CounterView()
                With view
                    .Id = counter.Id.ToString()
                    .Name = counter.Name
                    .Entries = counter.Entries
                    .Exits = counter.Exits
                    .IsCurrentlyLocked = counter.Locked
                    .LowerLimit = counter.LowerLimit
                    .UpperLimit = counter.UpperLimit

                    ' Access counters must have a location of a known type, compared without
                    ' regard to case. A missing location or any other type skips the counter
                    ' through Continue For. All other counter types are treated as threshold
                    ' counters with no location.
                    If (counter.TType = GHandShake.GGlobal.EACHS2CounterType.eictaccess) Then 'Même valeur pour date et access
                        If counter.Location Is Nothing Then
                            Continue For
                        End If
                        Select Case counter.Location.TType.ToLower()
                            Case "venue"
                                .Type = GSDControl.CounterTypeEnum.EVenue
                            Case "layout"
                                .Type = GSDControl.CounterTypeEnum.ELayout
                            Case "area"
                                .Type = GSDControl.CounterTypeEnum.EArea
                            Case "gate"
                                .Type = GSDControl.CounterTypeEnum.EGate
                            Case "checkpoint"
                                .Type = GSDControl.CounterTypeEnum.ECheckpoint
                            Case Else
                                Continue For
                        End Select
                        .LocationId = counter.Location.Id.ToString()
                        .LocationName = counter.Location.Name
                    Else
                        .Type = CounterTypeEnum.EThresholdCounter
                        .LocationId = String.Empty
                        .LocationName = String.Empty
                    End If
                End With
                ' A view is kept only when every bit of its Type is set in flags. With flags
                ' EVenue Or EGate, venue and gate counters stay and area counters are dropped.
                If (flags And view.Type) = view.Type Then
                    countersById.Add(counter.Id, view)
                End If
            End If
        Next
        ' With no counter kept, ReDim to -1 gives a zero-length array, so the caller gets an empty
        ' array rather than Nothing.
        ReDim views(countersById.Values.Count - 1)
        countersById.Values.CopyTo(views, 0)
        Return views
    End Function

End Class

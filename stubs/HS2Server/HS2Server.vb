' Stand-in: a plain replacement of the HS2 access-control server (see the class comment below).
Imports System.Net

''' <summary>
''' Stand-in: a plain replacement of the HS2 access-control server, which is not to be had here (the
''' real one commands the gates). It listens on 127.0.0.1 and keeps, in memory, what GHS2Request
''' sends it: whitelist records insert, top up (consume), cancel, block and unblock permissions of
''' data carriers. It answers permission, usage, transaction and counter inquiries from what it
''' kept. A gate passage is reported with GET /gate: it is accepted or refused by the permissions
''' kept (validity, blocks, credit, venue capacity; time is paid later), recorded as a
''' transaction and counted.
''' </summary>
Public Class HS2Server
  Private ReadOnly Listener As New HttpListener
  Private ReadOnly Tickets As New Dictionary(Of String, GTicket)
  Private ReadOnly TicketBlocks As New Dictionary(Of String, GWhiteListRecord)
  Private ReadOnly PermissionBlocks As New Dictionary(Of String, GWhiteListRecord)
  Private ReadOnly GateCounters As New Dictionary(Of String, GCounter)
  Private ReadOnly Venue As New GCounter With {.Id = 1, .Name = "Venue", .Location = New GCounter.GLocation With {.TType = "venue", .Id = 1, .Name = "Venue"}}
  Private Shared ReadOnly QuantityTypes() As String = {"DAYS", "POINTS", "TIMETICKETPERIOD"}

  ''' <summary>How many people the venue holds; entries beyond are refused (status 4).</summary>
  Public Capacity As Integer = 1000

  Public Sub Start(ByVal Port As Integer)
    Listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
    Listener.Start()
    Dim Worker As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
    Worker.Start()
  End Sub

  Public Sub [Stop]()
    Listener.Close()
  End Sub

  Private Sub Serve()
    While Listener.IsListening
      Dim Context As HttpListenerContext
      Try
        Context = Listener.GetContext()
      Catch ex As Exception
        Exit While
      End Try
      Dim Reply As String
      Try
        If Context.Request.HttpMethod = "POST" Then
          Using Reader As New IO.StreamReader(Context.Request.InputStream, Text.Encoding.UTF8)
            Reply = Handle(GHSHData.FromXml(Reader.ReadToEnd)).ToXml
          End Using
        Else
          Dim Query As Specialized.NameValueCollection = Context.Request.QueryString
          Reply = Pass(CType(CInt(Query("coding")), GGlobal.EACHS2Coding), Query("utid"), If(Query("area"), "Main"), Query("gate"), If(Query("checkpoint"), Query("gate")), Query("exit") <> "1").ToString
        End If
      Catch ex As Exception
        Context.Response.StatusCode = 500
        Reply = ex.Message
      End Try
      Dim Body() As Byte = Text.Encoding.UTF8.GetBytes(Reply)
      Context.Response.OutputStream.Write(Body, 0, Body.Length)
      Context.Response.Close()
    End While
  End Sub

  Private Shared Function Key(ByVal Coding As GGlobal.EACHS2Coding, ByVal UTID As String) As String
    Return CInt(Coding) & ":" & UTID
  End Function

  Private Shared Function IsBlocked(ByVal Blocks As Dictionary(Of String, GWhiteListRecord), ByVal BlockKey As String, ByVal Moment As Date) As Boolean
    Dim Block As GWhiteListRecord = Nothing
    If Not Blocks.TryGetValue(BlockKey, Block) Then Return False
    Return Block.DFrom.Value <= Moment AndAlso (Block.DTo.Value = Date.MinValue OrElse Moment <= Block.DTo.Value)
  End Function

  ''' <summary>Applies the records and answers the inquiries of one request.</summary>
  Public Function Handle(ByVal Request As GHSHData) As GHSHData
    Dim Answer As New GHSHData With {.CompanyID = Request.CompanyID}
    SyncLock Tickets
      For Each Record As GWhiteListRecord In Request.WhiteListRecords
        Dim Problem As String = Apply(Record)
        If Problem <> "" Then Answer.Response = New GResponseView With {.Status = GResponseView.StatusEnum.KO, .ErrorText = Problem}
      Next
      For Each Inquiry As GInquiry In Request.Inquiries
        Answer.Inquiries.Add(Inquire(Inquiry, Answer))
      Next
    End SyncLock
    Return Answer
  End Function

  Private Function Apply(ByVal Record As GWhiteListRecord) As String
    Dim TicketKey As String = Key(Record.Coding, Record.UTID)
    Dim Ticket As GTicket = Nothing
    Tickets.TryGetValue(TicketKey, Ticket)
    If Ticket Is Nothing AndAlso (Record.Action = GGlobal.EACHS2Action.INSERT OrElse Record.Action = GGlobal.EACHS2Action.CONSUME) Then
      Ticket = New GTicket With {.Coding = Record.Coding, .UTID = Record.UTID}
      Tickets.Add(TicketKey, Ticket)
    End If
    If Ticket Is Nothing Then Return "Unknown data carrier " & Record.UTID
    For Each Permission As GPermission In Record.Permissions
      Dim Kept As GPermission = Ticket.Permissions.Find(Function(p) p.UPId = Permission.UPId)
      Select Case Record.Action
        Case GGlobal.EACHS2Action.INSERT
          If Kept IsNot Nothing Then Ticket.Permissions.Remove(Kept)
          Ticket.Permissions.Add(Permission)
        Case GGlobal.EACHS2Action.CONSUME
          If Kept Is Nothing Then Ticket.Permissions.Add(Permission) Else Kept.TSPropertyList.AddRange(Permission.TSPropertyList)
        Case Else
          If Kept Is Nothing Then Return "Unknown permission " & Permission.UPId
          If Record.Action = GGlobal.EACHS2Action.CANCEL Then Ticket.Permissions.Remove(Kept)
          If Record.Action = GGlobal.EACHS2Action.BLOCK Then PermissionBlocks(Kept.UPId) = Record
          If Record.Action = GGlobal.EACHS2Action.UNBLOCK Then PermissionBlocks.Remove(Kept.UPId)
      End Select
    Next
    If Record.Permissions.Count = 0 Then
      If Record.Action = GGlobal.EACHS2Action.BLOCK Then TicketBlocks(TicketKey) = Record
      If Record.Action = GGlobal.EACHS2Action.UNBLOCK Then TicketBlocks.Remove(TicketKey)
    End If
    Return ""
  End Function

  Private Function Inquire(ByVal Inquiry As GInquiry, ByVal Answer As GHSHData) As GInquiry
    Dim Result As New GInquiry With {.Options = Inquiry.Options, .Coding = Inquiry.Coding, .UTID = Inquiry.UTID, .UPId = Inquiry.UPId, .DFrom = Inquiry.DFrom, .DTo = Inquiry.DTo}
    If (Inquiry.Options And GGlobal.EACHS2InquiryOption.eiocounter) <> 0 Then
      Answer.Counters.Add(Venue)
      Answer.Counters.AddRange(GateCounters.Values)
      If (Inquiry.Options And GGlobal.EACHS2InquiryOption.eiothresold) <> 0 Then
        Answer.Counters.Add(New GCounter With {.Id = 2, .Name = "Occupancy", .TType = GGlobal.EACHS2CounterType.eictthreshold, .Entries = Venue.Entries, .Exits = Venue.Exits,
                                               .LowerLimit = 0, .UpperLimit = Capacity, .Locked = Venue.Entries - Venue.Exits >= Capacity})
      End If
      Return Result
    End If
    Dim Ticket As GTicket = Nothing
    If Not Tickets.TryGetValue(Key(Inquiry.Coding, Inquiry.UTID), Ticket) Then Return Result
    Dim Answered As New GTicket With {.Coding = Ticket.Coding, .UTID = Ticket.UTID, .Blocked = IsBlocked(TicketBlocks, Key(Ticket.Coding, Ticket.UTID), Date.Now)}
    For Each Permission As GPermission In Ticket.Permissions
      If Not String.IsNullOrEmpty(Inquiry.UPId) AndAlso Inquiry.UPId <> Permission.UPId Then Continue For
      Dim Copy As New GPermission With {.UPId = Permission.UPId, .TSPropertyList = Permission.TSPropertyList, .Blocked = IsBlocked(PermissionBlocks, Permission.UPId, Date.Now)}
      If (Inquiry.Options And GGlobal.EACHS2InquiryOption.eiolast) <> 0 Then
        Dim Used As GTransaction = Permission.Transactions.FindLast(Function(t) t.Status = 0 AndAlso t.Venue.Entry)
        Copy.bKnownTicketUsage = True
        Copy.PermissionUsed = Used IsNot Nothing
        If Used IsNot Nothing Then Copy.LastDate = Used.DDate
      End If
      If (Inquiry.Options And GGlobal.EACHS2InquiryOption.eiotransaction) <> 0 Then
        Copy.Transactions = Permission.Transactions.FindAll(Function(t) t.DDate.Value >= Inquiry.DFrom.Value AndAlso (Inquiry.DTo.Value = Date.MinValue OrElse t.DDate.Value <= Inquiry.DTo.Value) _
                                                               AndAlso (t.Status = 0 OrElse (Inquiry.Options And GGlobal.EACHS2InquiryOption.eioerrors) <> 0))
      End If
      Answered.Permissions.Add(Copy)
    Next
    Result.Tickets.Add(Answered)
    Return Result
  End Function

  ''' <summary>The credit type of a permission ("" when it has none) and what is left of it.</summary>
  Private Shared Function Remaining(ByVal Permission As GPermission, ByRef QuantityType As String) As Integer
    Dim Left As Integer = 0
    QuantityType = ""
    For Each TSProperty As GTSProperty In Permission.TSPropertyList
      If Array.IndexOf(QuantityTypes, TSProperty.TType) >= 0 Then
        QuantityType = TSProperty.TType
        Left += CInt(Val(TSProperty.Id))
      End If
    Next
    For Each Transaction As GTransaction In Permission.Transactions
      If Transaction.Status = 0 AndAlso Transaction.UsedValue > 0 Then Left -= Transaction.UsedValue
    Next
    Return Left
  End Function

  Private Shared Function IsInValidity(ByVal Permission As GPermission, ByVal Moment As Date) As Boolean
    Dim Validity As GTSProperty = Permission.TSPropertyList.Find(Function(p) p.TType = "VALIDITY")
    Return Validity Is Nothing OrElse (Validity.From.Value <= Moment AndAlso Moment <= Validity.TTo.Value)
  End Function

  ''' <summary>
  ''' A passage at a gate: 0 accepted, 1 no valid permission, 2 blocked, 3 no credit left,
  ''' 4 venue full. Days are used once a day, points once an entry; exits use nothing. Time is
  ''' paid later: a time ticket is let in past its credit, and each stay uses its started hours
  ''' (the first at the entry, the others at the exit).
  ''' </summary>
  Public Function Pass(ByVal Coding As GGlobal.EACHS2Coding, ByVal UTID As String, ByVal Area As String, ByVal Gate As String, ByVal Checkpoint As String, ByVal Entry As Boolean) As Integer
    SyncLock Tickets
      Dim Moment As Date = Date.Now
      Dim Ticket As GTicket = Nothing
      If Not Tickets.TryGetValue(Key(Coding, UTID), Ticket) Then Return 1
      Dim Status As Integer = If(IsBlocked(TicketBlocks, Key(Coding, UTID), Moment), 2, 1)
      Dim Chosen As GPermission = Nothing
      Dim QuantityType As String = "", Left As Integer
      If Status = 1 Then
        For Each Permission As GPermission In Ticket.Permissions
          If Not IsInValidity(Permission, Moment) Then Continue For
          If IsBlocked(PermissionBlocks, Permission.UPId, Moment) Then Status = 2 : Continue For
          Left = Remaining(Permission, QuantityType)
          If Entry AndAlso QuantityType <> "" AndAlso QuantityType <> "TIMETICKETPERIOD" AndAlso Left <= 0 Then Status = 3 : Continue For
          Chosen = Permission
          Status = 0
          Exit For
        Next
      End If
      If Status = 0 AndAlso Entry AndAlso Venue.Entries - Venue.Exits >= Capacity Then Status = 4
      Dim Transaction As New GTransaction With {.DDate = New GBasic.GBDate(Moment), .Status = Status, .UsedValue = -1, .CurrentValue = -1}
      Transaction.Area.Name = Area
      Transaction.Gate.Name = Gate
      Transaction.Checkpoint.Name = Checkpoint
      Transaction.Venue.Entry = Entry
      If Status <> 0 Then
        If Ticket.Permissions.Count > 0 Then Ticket.Permissions(0).Transactions.Add(Transaction)
        Return Status
      End If
      Dim Entries As List(Of GTransaction) = Chosen.Transactions.FindAll(Function(t) t.Status = 0 AndAlso t.Venue.Entry)
      Transaction.Venue.FirstEntry = Entry AndAlso Entries.Count = 0
      Transaction.Venue.FirstDayEntry = Entry AndAlso Not Entries.Exists(Function(t) t.DDate.Value.Date = Moment.Date)
      If QuantityType <> "" Then
        Transaction.UsedValue = If(Not Entry, 0, If(QuantityType = "DAYS", If(Transaction.Venue.FirstDayEntry, 1, 0), 1))
        Dim Last As GTransaction = Chosen.Transactions.FindLast(Function(t) t.Status = 0)
        If QuantityType = "TIMETICKETPERIOD" AndAlso Not Entry AndAlso Last IsNot Nothing AndAlso Last.Venue.Entry Then
          Transaction.UsedValue = Math.Max(0, CInt(Math.Ceiling((Moment - Last.DDate.Value).TotalHours)) - 1)
        End If
        Transaction.CurrentValue = Left - Transaction.UsedValue
      End If
      Chosen.Transactions.Add(Transaction)
      Count(Venue, Entry)
      If Not GateCounters.ContainsKey(Gate) Then
        GateCounters.Add(Gate, New GCounter With {.Id = 10 + GateCounters.Count, .Name = Gate, .Location = New GCounter.GLocation With {.TType = "gate", .Id = 10 + GateCounters.Count, .Name = Gate}})
      End If
      Count(GateCounters(Gate), Entry)
      Return 0
    End SyncLock
  End Function

  Private Shared Sub Count(ByVal Counter As GCounter, ByVal Entry As Boolean)
    If Entry Then Counter.Entries += 1 Else Counter.Exits += 1
  End Sub
End Class

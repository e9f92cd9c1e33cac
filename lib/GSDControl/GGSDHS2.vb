''' <summary>
''' The HS2 (handshake 2) calls of the access control: the HS2 config of a company, reading the
''' permissions of a data carrier (first/next), their usage and credit, blocking and unblocking a
''' carrier or a permission, and cancelling a sold control. Each call is one GHS2Request.
''' </summary>
Public Class GGSDHS2
   ''' <summary>
   ''' This trace is shared by all instances. WriteTrace goes through it, and GHS2Request.Post
   ''' reaches it through GSDGlobal.GGSDHS2 to log failed sends.
   ''' </summary>
   Private Shared ReadOnly Trace As New GBasicCS.GTrace(GBasicCS.TraceSourceEnum.AccessControl)

   ''' <summary>
   ''' Permissions and PermissionIndex form a cursor. GetAllPermissions fills it and
   ''' GetFirstPermission and GetNextPermission walk it. An instance holds one carrier's list at a
   ''' time, and each GetAllPermissions call replaces it.
   ''' </summary>
   Private ReadOnly Permissions As New List(Of GHandShake.GPermission)
   Private PermissionIndex As Integer

   ''' <summary>The company's HS2 config, or Nothing when HS2 does not control it.</summary>
   Public Shared Function GetHandshakeConfig(ByVal CompanyCode As String) As GACHS2G7Config
      Dim Config As New GACHS2G7Config
      ' GHS2Request's constructor relies on this. A Nothing config makes every Post of that
      ' request return an ERR response without contacting any server.
      If Config.Find(CompanyCode) Then Return Config
      Return Nothing
   End Function

   Public Sub WriteTrace(ByVal Level As GBasicCS.TraceLevel, ByVal Text As String)
      Trace.Print(Level, Text)
   End Sub

   ''' <summary>
   ''' Each record is sent as its own request. Post turns network and server errors into an ERR
   ''' status, so this returns False instead of throwing, and only an OK status counts as success.
   ''' </summary>
   Private Shared Function SendRecord(ByVal CompanyCode As String, ByVal Record As GHandShake.GWhiteListRecord) As Boolean
      Dim Request As New GHS2Request(CompanyCode)
      Request.AddWhitelistRecord(Record)
      Return Request.Send(True).Status = GHandShake.GResponseView.StatusEnum.OK
   End Function

   ''' <summary>
   ''' A Nothing UPId leaves the record without a permission, so its action addresses the whole
   ''' carrier. A given UPId adds that one permission and narrows the action to it. This is the only
   ''' difference between the ticket and permission variants of Block and UnBlock.
   ''' </summary>
   Private Shared Function NewRecord(ByVal Action As GHandShake.GGlobal.EACHS2Action, ByVal Coding As GHandShake.GGlobal.EACHS2Coding, ByVal UTID As String, ByVal UPId As String) As GHandShake.GWhiteListRecord
      Dim Record As New GHandShake.GWhiteListRecord With {.Action = Action}
      Record.SetCodingAndUTID(Coding, UTID)
      If UPId IsNot Nothing Then Record.AddPermission(New GHandShake.GPermission With {.UPId = UPId})
      Return Record
   End Function

   ''' <summary>Cancels the permission of a sold ticket on the data carrier ("chiptype-serial").</summary>
   Public Function CancelHandshake2Control(ByVal CompanyCode As String, ByVal SerialNumber As String, ByVal Ticket As GDevice.GRTicketCode) As GDevice.GDeclaration.ERequestStatus
      ' The coding and the UTID are both taken from the same serial string, and the ticket's
      ' PermissionUPID limits the cancel to that permission. Every failure maps to RES25.
      Dim Record As GHandShake.GWhiteListRecord = NewRecord(GHandShake.GGlobal.EACHS2Action.CANCEL, GHandShake.GGlobal.MakeCoding(SerialNumber), GHandShake.GGlobal.MakeUTID(SerialNumber), Ticket.PermissionUPID)
      If SendRecord(CompanyCode, Record) Then Return GDevice.GDeclaration.ERequestStatus.SCS00_COMPLETED
      Return GDevice.GDeclaration.ERequestStatus.RES25_ERRINVIOHANDSHAKE
   End Function

   Private Shared Function Block(ByVal Action As GHandShake.GGlobal.EACHS2Action, ByVal CompanyCode As String, ByVal Coding As GHandShake.GGlobal.EACHS2Coding, ByVal UTID As String, ByVal UPId As String, ByVal Reason As GHandShake.GGlobal.EACHS2BlockingReason, ByVal Message As String, ByVal StartDate As Date, ByVal EndDate As Date) As Boolean
      Dim Record As GHandShake.GWhiteListRecord = NewRecord(Action, Coding, UTID, UPId)
      Record.BlockingReason = Reason
      Record.Message = Message
      ' The block period travels in the record's DFrom and DTo.
      Record.DFrom.Value = StartDate
      Record.DTo.Value = EndDate
      Return SendRecord(CompanyCode, Record)
   End Function

   Public Function BlockTicket(ByVal CompanyCode As String, ByVal Coding As GHandShake.GGlobal.EACHS2Coding, ByVal UTID As String, ByVal Reason As GHandShake.GGlobal.EACHS2BlockingReason, ByVal Message As String, ByVal StartDate As Date, ByVal EndDate As Date) As Boolean
      ' Passes Nothing as the UPId so the block covers the whole carrier.
      Return Block(GHandShake.GGlobal.EACHS2Action.BLOCK, CompanyCode, Coding, UTID, Nothing, Reason, Message, StartDate, EndDate)
   End Function

   Public Function UnBlockTicket(ByVal CompanyCode As String, ByVal Coding As GHandShake.GGlobal.EACHS2Coding, ByVal UTID As String) As Boolean
      ' An unblock carries no reason, message or period.
      Return SendRecord(CompanyCode, NewRecord(GHandShake.GGlobal.EACHS2Action.UNBLOCK, Coding, UTID, Nothing))
   End Function

   Public Function BlockPermission(ByVal CompanyCode As String, ByVal Coding As GHandShake.GGlobal.EACHS2Coding, ByVal UTID As String, ByVal UPId As String, ByVal Reason As GHandShake.GGlobal.EACHS2BlockingReason, ByVal Message As String, ByVal StartDate As Date, ByVal EndDate As Date) As Boolean
      Return Block(GHandShake.GGlobal.EACHS2Action.BLOCK, CompanyCode, Coding, UTID, UPId, Reason, Message, StartDate, EndDate)
   End Function

   Public Function UnBlockPermission(ByVal CompanyCode As String, ByVal Coding As GHandShake.GGlobal.EACHS2Coding, ByVal UTID As String, ByVal UPId As String) As Boolean
      Return SendRecord(CompanyCode, NewRecord(GHandShake.GGlobal.EACHS2Action.UNBLOCK, Coding, UTID, UPId))
   End Function

   ''' <summary>The permissions that HS2 answers, in answer order.</summary>
   Private Shared Function AnsweredPermissions(ByVal Answer As GHandShake.GHSHData) As List(Of GHandShake.GPermission)
      Dim Result As New List(Of GHandShake.GPermission)
      ' Answer is Nothing when Post failed, so callers get an empty list instead of an exception.
      If Answer Is Nothing Then Return Result
      ' Flattens inquiries, then tickets, then permissions in answer order. A carrier with no
      ' tickets yields an empty list.
      For Each Inquiry As GHandShake.GInquiry In Answer.Inquiries
         For Each Ticket As GHandShake.GTicket In Inquiry.Tickets
            Result.AddRange(Ticket.Permissions)
         Next
      Next
      Return Result
   End Function

   ''' <summary>Loads the data carrier's permissions for GetFirstPermission/GetNextPermission.</summary>
   Public Function GetAllPermissions(ByVal CompanyCode As String, ByVal Coding As GHandShake.GGlobal.EACHS2Coding, ByVal UTID As String) As ValidationView
      Dim Request As New GHS2Request(CompanyCode)
      Request.AddInquiryPermissions(Coding, UTID, GHandShake.GGlobal.EACHS2InquiryOption.eioticket Or GHandShake.GGlobal.EACHS2InquiryOption.eiopermissions, Nothing)
      ' The list is cleared before sending. After a failed send, GetFirstPermission then returns
      ' False instead of returning an earlier carrier's permissions.
      Permissions.Clear()
      PermissionIndex = 0
      If Request.Send() = False Then Return New ValidationView(False)
      Permissions.AddRange(AnsweredPermissions(Request.GetAnswer))
      Return New ValidationView(True)
   End Function

   Public Function GetFirstPermission(ByRef Permission As GHandShake.GPermission) As Boolean
      ' Resetting the index lets the same loaded list be walked again without a new request.
      PermissionIndex = 0
      Return GetNextPermission(Permission)
   End Function

   Public Function GetNextPermission(ByRef Permission As GHandShake.GPermission) As Boolean
      ' Example with two permissions: GetFirstPermission returns item 0 and moves the index to 1.
      ' The next call returns item 1 and moves it to 2. The call after that sets Permission to
      ' Nothing and returns False.
      If PermissionIndex >= Permissions.Count Then
         Permission = Nothing
         Return False
      End If
      Permission = Permissions(PermissionIndex)
      PermissionIndex += 1
      Return True
   End Function

   ''' <summary>Asks whether the permission was used and when last; fills PermissionUsed and LastDate.</summary>
   Public Function GetPermissionUsage(ByVal CompanyCode As String, ByVal Coding As GHandShake.GGlobal.EACHS2Coding, ByVal UTID As String, ByVal Permission As GHandShake.GPermission) As Boolean
      Dim Request As New GHS2Request(CompanyCode)
      ' The inquiry is narrowed to this permission's UPId and asks for its last use.
      Request.AddInquiryPermissions(Coding, UTID, GHandShake.GGlobal.EACHS2InquiryOption.eiopermissions Or GHandShake.GGlobal.EACHS2InquiryOption.eiolast, Permission.UPId)
      If Request.Send() = False Then Return False
      For Each Answered As GHandShake.GPermission In AnsweredPermissions(Request.GetAnswer)
         ' The answered values are copied into the caller's own object. bKnownTicketUsage marks
         ' that usage is now known. With no matching UPId the object is untouched and the result
         ' is False.
         If Answered.UPId = Permission.UPId Then
            Permission.PermissionUsed = Answered.PermissionUsed
            Permission.LastDate = Answered.LastDate
            Permission.bKnownTicketUsage = True
            Return True
         End If
      Next
      Return False
   End Function

   ''' <summary>
   ''' The credit of a permission: Purchased sums its quantity properties of the permission type
   ''' (sale and top-ups), Used sums the credit that its accepted transactions used.
   ''' </summary>
   Public Function GetCredit(ByVal CompanyCode As String, ByVal Coding As GHandShake.GGlobal.EACHS2Coding, ByVal UTID As String, ByVal UPId As String, ByVal PermissionType As GData.GDeclaration.ETicketPermissionType, ByRef Purchased As Integer, ByRef Used As Integer) As Boolean
      Dim QuantityType As String
      ' Points map to POINTS and time tickets to TIMETICKETPERIOD. Every other permission type is
      ' counted in DAYS.
      Select Case PermissionType
         Case GData.GDeclaration.ETicketPermissionType.ETPermissionPoints : QuantityType = "POINTS"
         Case GData.GDeclaration.ETicketPermissionType.ETPermissionTimeTickets : QuantityType = "TIMETICKETPERIOD"
         Case Else : QuantityType = "DAYS"
      End Select
      Dim Request As New GHS2Request(CompanyCode)
      Request.AddInquiryTransactions(Coding, UTID, GHandShake.GGlobal.EACHS2InquiryOption.eiopermissions Or GHandShake.GGlobal.EACHS2InquiryOption.eiotransaction, New GBDate, New GBDate, UPId)
      If Request.Send() = False Then Return False
      For Each Answered As GHandShake.GPermission In AnsweredPermissions(Request.GetAnswer)
         If Answered.UPId = UPId Then
            ' The totals are reset only once the permission is found. If it is not found,
            ' Purchased and Used keep the caller's values and the result is False.
            Purchased = 0
            Used = 0
            For Each TSProperty As GHandShake.GTSProperty In Answered.TSPropertyList
               ' Val turns a non-numeric Id into 0. Example: DAYS properties with Ids "3" and "2"
               ' give Purchased 5.
               If TSProperty.TType = QuantityType Then Purchased += CInt(Val(TSProperty.Id))
            Next
            For Each Transaction As GHandShake.GTransaction In Answered.Transactions
               ' Only transactions with status 0 and a positive used value count. Example: two
               ' accepted uses of 1 plus one use of 1 with another status give Used 2.
               If Transaction.Status = 0 AndAlso Transaction.UsedValue > 0 Then Used += Transaction.UsedValue
            Next
            Return True
         End If
      Next
      Return False
   End Function
End Class

Imports GSale.GDeclaration

''' <summary>
''' The sale side of the business database (the connection of GData): the connected cash state, its operations
''' and their kinds. The connected cash state also writes its operations into a journal file
''' (GB.GLocalPath\SCashState\CS<InternalRef>.txt). Its rows take part in the connection's transaction (the
''' caller's, when one is open) from its creation until it is disconnected: its end commits them once the cash
''' state is signed, else rolls them back.
''' </summary>
Public Class GGSale
   Public SCashState As GSCashState

   Private ReadOnly Property MDB() As GBasic.GMDB
      Get
         Return GData.GDGlobal.GD.MDB
      End Get
   End Property

   Public Function Init() As Boolean
      Return GData.GDGlobal.GD.DSN <> ""
   End Function

   Public Function IsSCashStateConnected() As Boolean
      Return SCashState IsNot Nothing
   End Function

   Public Sub DisconnectSCashState()
      If SCashState IsNot Nothing Then MDB.EndTransaction(SCashState.Signature.Value <> "")
      SCashState = Nothing
   End Sub

   ''' <summary>Creates a stopped cash state (not open for sales at a desk) and connects to it.</summary>
   Public Function CreateStoppedSCashState(ByVal CompanyCode As GBasic.GBString, ByVal UserCode As GBasic.GBString, ByVal CashDeskModelCode As GBasic.GBString, ByVal CashDeskCode As GBasic.GBString, ByVal AccountingDate As GBasic.GBDate) As Boolean
      Dim cs As New GSCashState
      cs.CompanyCode.Value = CompanyCode.Value
      cs.UserCode.Value = UserCode.Value
      cs.CashDeskModelCode.Value = CashDeskModelCode.Value
      cs.CashDeskCode.Value = CashDeskCode.Value
      cs.AccountingDate.Value = AccountingDate.Value
      cs.Stopped.Value = True
      cs.InternalRef.Value = GBasic.GBGlobal.GB.InternalRef()
      Dim Begun As Boolean = SCashState Is Nothing
      If Begun AndAlso Not MDB.BeginTransaction() Then Return False
      If Not cs.AddNew(True) Then
         ' Nothing of the cash state was written: it leaves the transaction to whoever else uses it.
         If Begun Then MDB.EndTransaction(True)
         Return False
      End If
      SCashState = cs
      Return True
   End Function

   ''' <summary>The journal file of the connected cash state.</summary>
   Public Function GetSCashStateFilePath(ByRef Path As String) As Boolean
      If SCashState Is Nothing Then Return False
      Path = GBasic.GBGlobal.GB.GLocalPath & "\SCashState\CS" & SCashState.InternalRef.Value & ".txt"
      Return True
   End Function

   ''' <summary>Saves an operation into the connected cash state (Mode 1 adds it, otherwise updates it).</summary>
   Public Function AddNewUpdateSOperation(ByVal Operation As GSOperation, ByVal Mode As Integer, ByVal GCommit As Boolean) As Boolean
      If SCashState Is Nothing Then Return False
      Operation.SCashState_InternalRef.Value = SCashState.InternalRef.Value
      If Operation.CompanyCode.Value = "" Then Operation.CompanyCode.Value = SCashState.CompanyCode.Value
      If Operation.OperationDate.Value = Date.MinValue Then Operation.OperationDate.Value = Now
      If Not If(Mode = 1, Operation.AddNew(GCommit), Operation.Update(GCommit)) Then Return False
      Dim path As String = ""
      GetSCashStateFilePath(path)
      Try
         IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path.Replace("\"c, "/"c)))
         IO.File.AppendAllText(path.Replace("\"c, "/"c), Operation.InternalRef & ";" & Operation.OperationType & ";" & Operation.TicketCode.Value & ";" & Operation.Quantity & ";" & Operation.Amount.Value & Environment.NewLine)
      Catch ex As Exception
         GBasic.GBGlobal.GB.Error.SetError(GBasic.ErrEnumeration.gDEFile, ex.Message)
         Return False
      End Try
      Return True
   End Function

   ''' <summary>The operation of the connected cash state with the highest internal reference.</summary>
   Public Function FindLastOperation(ByRef Operation As GSOperation) As Boolean
      Dim rs As GBasic.GMDBResultSet = Nothing
      If SCashState Is Nothing OrElse Not MDB.ExecuteQueryWithResultNoNbr("SELECT MAX(InternalRef) AS r FROM SOperation WHERE SCashState_InternalRef=?", rs, SCashState.InternalRef.Value) OrElse IsDBNull(rs.rdoColumns("r").Value) Then Return False
      Return FindSOperation(CLng(rs.rdoColumns("r").Value), Operation)
   End Function

   Public Function FindSOperation(ByVal InternalRef As Long, ByRef Operation As GSOperation) As Boolean
      If Operation Is Nothing Then Operation = New GSOperation
      If SCashState Is Nothing Then Return Operation.FindBy("InternalRef", InternalRef)
      Return Operation.FindBy("SCashState_InternalRef", SCashState.InternalRef, "InternalRef", InternalRef)
   End Function

   ''' <summary>The operation of the cash state whose external reference is Ref.</summary>
   Public Function FindSOperationFromRef(ByVal CashState As GSCashState, ByVal Ref As GBasic.GBString, ByRef Operation As GSOperation) As Boolean
      If Operation Is Nothing Then Operation = New GSOperation
      If CashState Is Nothing Then Return False
      Return Operation.FindBy("SCashState_InternalRef", CashState.InternalRef, "ExternalRef", Ref)
   End Function

   ''' <summary>True when the sales of the connected cash state are paid to the cent.</summary>
   Public Function IsBalanceOK(ByRef BalanceOK As Boolean) As Boolean
      Dim rs As GBasic.GMDBResultSet = Nothing, sales As Double, payments As Double
      If SCashState Is Nothing OrElse Not MDB.ExecuteQueryWithResultNoNbr("SELECT OperationType, Amount FROM SOperation WHERE SCashState_InternalRef=?", rs, SCashState.InternalRef.Value) Then Return False
      While Not rs.EOF
         Dim t As Integer = CInt(rs.rdoColumns("OperationType").Value)
         Dim a As Double = If(IsDBNull(rs.rdoColumns("Amount").Value), 0, CDbl(rs.rdoColumns("Amount").Value))
         If IsSaleOperation(t) Then sales += a
         If IsPaymentOperation(t) Then payments += a
         rs.MoveNext()
      End While
      BalanceOK = Math.Abs(sales - payments) < 0.005
      Return True
   End Function

   Public Function IsSaleOperation(ByVal OperationType As Integer) As Boolean
      Return (OperationType >= EOperation.EOPFirstEntry AndAlso OperationType <= EOperation.EOPSmartSubscribe) OrElse IsCancelOperation(OperationType)
   End Function

   Public Function IsPaymentOperation(ByVal OperationType As Integer) As Boolean
      Return OperationType = EOperation.EOPPayment
   End Function

   Public Function IsCancelOperation(ByVal OperationType As Integer) As Boolean
      Return OperationType >= EOperation.EOPReservedForCancelFee AndAlso OperationType <= EOperation.EOPReservedForCancelSSubscribe
   End Function
End Class

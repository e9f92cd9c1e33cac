' Imports cash-state records into the sale base. Each record is set up by InitObject, filled by
' InitField, normalised by CleanObject and checked by IsObjectValid. AddNew then creates a stopped
' cash state with an opening transaction-Z operation numbered 1. BeginExtract stores the import
' and a file helper, and AddNew points that helper at the new cash-state file. If a transaction is
' not committed, or EndRun fails, the code disconnects, waits 500 ms and deletes that file. When a
' cash state is still connected, EndRun adds a closing transaction-Z operation, checks the balance
' and updates the signature.
Imports GBasic
Imports GData
Imports GSale

Friend Class GWTSCashState
	Implements GWTInterface

	''' <summary>
	''' Set by BeginExtract and used by AddNew for tracing, so BeginExtract must run before AddNew.
	''' </summary>
	Private Import As GImport

	''' <summary>
	''' Created by BeginExtract. Its Path is set only when AddNew gets the cash-state file path, and
	''' EndTransaction and EndRun delete it.
	''' </summary>
	Private csBFile As GBasicFile
	
	Private Sub Class_Terminate_Renamed()
        Import = Nothing
	End Sub
	Public Sub New()
		MyBase.New
	End Sub
	
	''' <summary>
	''' Finding an existing record is not supported: this logs a major error and returns False.
	''' </summary>
	Public Function FindObject(ByRef O As Object) As Boolean Implements GWTInterface.FindObject
		GGlobal.GGIMPI.Error.InitWithString("Non implémenté", GBasic.GDeclaration.EErrorLevel.EEMajor, "GWTSCashState", "GWTInterface_FindObject")
		FindObject = False
	End Function
	
	Public Function GetBaseId() As String Implements GWTInterface.GetBaseId
        GetBaseId = "GSale"
    End Function

    Public Function GetBaseType() As GBasic.GDeclaration.EDBDriverType Implements GWTInterface.GetBaseType
        GetBaseType = GBasic.GDeclaration.EDBDriverType.EDBTSale
    End Function
	
	''' <summary>
	''' Only inserts are permitted, so every other data operation returns False.
	''' </summary>
	Public Function IsDataOperationAllowed(ByRef DataOperation As GDeclaration.EDataOperation) As Boolean Implements GWTInterface.IsDataOperationAllowed
		IsDataOperationAllowed = (DataOperation = GDeclaration.EDataOperation.EDOInsert)
	End Function
	
	Public Function IsAllowed() As Boolean Implements GWTInterface.IsAllowed
		IsAllowed = True
	End Function
	
	''' <summary>
	''' Fills a missing accounting date with the current time and then truncates the date to the
	''' start of its day. For example, 14:35 becomes 00:00:00 of the same day.
	''' </summary>
	Public Function CleanObject(ByRef O As Object) As Boolean Implements GWTInterface.CleanObject
        Dim CashState As GSCashState
        CashState = O

        'If not date, set the current date
        If CashState.AccountingDate.DateIsNull Then
            CashState.AccountingDate.Value = Now
        End If
        'Cashstate only save time 0:00:00
        CashState.AccountingDate.Value = CashState.AccountingDate.StartOfDay

        CleanObject = True
    End Function
	
	''' <summary>
	''' The checks run in order (user, cash desk model, season status), and each one runs only if
	''' the previous one passed. On any failure the cash state is disconnected, so a rejected record
	''' does not leave it connected.
	''' </summary>
	Public Function IsObjectValid(ByRef O As Object) As Boolean Implements GWTInterface.IsObjectValid
        Dim CashState As GSCashState
        CashState = O

        IsObjectValid = True

        If IsObjectValid Then
            IsObjectValid = GGlobal.Validator.IsUserValid(CashState.UserCode.Value)
        End If
        If IsObjectValid Then
            IsObjectValid = GGlobal.Validator.IsCashDeskModelValid(CashState.CashDeskModelCode.Value)
        End If
        If IsObjectValid Then
            IsObjectValid = GGlobal.Validator.IsSeasonStatusValid
        End If

        If IsObjectValid = False Then
            GSaleGSLGlobal_definst.GSL.DisconnectSCashState()
        End If
    End Function
	
	''' <summary>
	''' Does nothing and returns True when no cash state is connected. Otherwise each step runs only
	''' if the previous one succeeded.
	''' </summary>
	Public Function EndRun() As Boolean Implements GWTInterface.EndRun
		Dim Result As Boolean
        Dim LastOperation As GSOperation
        LastOperation = New GSOperation
        Dim IsBalanceOK As Boolean
        Dim NewOperation As GSOperation
        NewOperation = New GSOperation

        Result = True
        'Add % transaction for the Transaction Z

        If GSaleGSLGlobal_definst.GSL.IsSCashStateConnected = True Then
            GSaleGSLGlobal_definst.GSL.FindLastOperation(LastOperation)

            'Add new operation Z
            If Result = True Then
                'Add a new operation in S file for the transaction Z
                NewOperation.OperationType = GSale.GDeclaration.EOperation.EOTransactionZ
                ' The new operation continues the numbering of the last operation. For example, a
                ' last TransactionCode of 7 and InternalRef of 7 give 8 and 8.
                NewOperation.TransactionCode = LastOperation.TransactionCode + 1
				NewOperation.InternalRef = LastOperation.InternalRef + 1
                Result = GSaleGSLGlobal_definst.GSL.AddNewUpdateSOperation(NewOperation, 1, True)
			End If

			If Result = True Then
                'Check balance
                Result = GSaleGSLGlobal_definst.GSL.IsBalanceOK(IsBalanceOK)
            End If

            If Result Then
                'Balance must be OK if transactions have begun
                Result = IsBalanceOK
                If Result = False Then
                    GGlobal.GGIMPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrCSBalanceNotOK, True), GBasic.GDeclaration.EErrorLevel.EEMajor, "GWTSCashState", "GWTInterface_EndRun")
                End If
            End If

            If Result Then
                'EndCashState for printing report
                Result = GSaleGSLGlobal_definst.GSL.SCashState.UpdateSignature()
                If Result = False Then
                    GGlobal.GGIMPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrSignPosition, True), GBasic.GDeclaration.EErrorLevel.EEMajor, "GWTSCashState", "GWTInterface_EndRun")
                End If
            End If

            ' Runs whether or not the previous steps succeeded, so the file is released before any
            ' deletion.
            GSaleGSLGlobal_definst.GSL.DisconnectSCashState()

            ' On failure the file is deleted so the next extraction starts again. The 500 ms pause
            ' gives the disconnect time to close the file.
            If Result = False Then
                'Wait until file is closed
                GBasicGBGlobal_definst.GB.FSystem.Sleep(500)
                'Delete file for next extraction
                csBFile.Delete()
            End If
        End If

        EndRun = Result
    End Function
	
	''' <summary>
	''' No work is needed here; rollback handling is done in EndTransaction.
	''' </summary>
	Public Function BeginTransaction() As Boolean Implements GWTInterface.BeginTransaction
        BeginTransaction = True
    End Function
	
	''' <summary>
	''' If the transaction is not committed while a cash state is connected, this disconnects and
	''' deletes the cash-state file. It returns True in every case.
	''' </summary>
	Public Function EndTransaction(ByRef commit As Boolean) As Boolean Implements GWTInterface.EndTransaction
		
		If commit = False And GSaleGSLGlobal_definst.GSL.IsSCashStateConnected = True Then
            'If no commit, we disconnect the CashState
            GSaleGSLGlobal_definst.GSL.DisconnectSCashState()

            'Wait until file is closed
            GBasicGBGlobal_definst.GB.FSystem.Sleep(500)
            'Delete file for next extraction
            csBFile.Delete()
		End If
		
		EndTransaction = True
	End Function
	
	Public Function EndExtract() As Boolean Implements GWTInterface.EndExtract
		EndExtract = True
	End Function
	
	''' <summary>
	''' Must run before AddNew, EndTransaction and EndRun, because they use Import and csBFile.
	''' </summary>
	Public Function BeginExtract(ByRef pImport As GImport) As Boolean Implements GWTInterface.BeginExtract
        Import = pImport
        csBFile = New GBasicFile
        BeginExtract = True
	End Function
	
	Public Function GetNewObject() As Object Implements GWTInterface.GetNewObject
        GetNewObject = New GSCashState
    End Function

    ''' <summary>
    ''' Runs three steps, each only if the previous one succeeded: create the cash state, trace its
    ''' file, then add operation 1.
    ''' </summary>
    Public Function AddNew(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.AddNew
        Dim CashState As GSCashState
        Dim Transaction As GSOperation
        Transaction = New GSOperation
        Dim Result As Boolean
        Dim alTrace As String = ""

        CashState = O
        Result = True

        If Result = True Then
            'Put a tr$ at the open session state
            GWGlobal.DisplayStatus(GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMCreatingCS, True))

            'Create CashState
            Result = GSaleGSLGlobal_definst.GSL.CreateStoppedSCashState(GGlobal.GGIMPI.Cashier.CompanyCode, CashState.UserCode, CashState.CashDeskModelCode, CashState.CashDeskCode, CashState.AccountingDate)
        End If

        If Result = True Then
            ' If the path cannot be read, no trace line is written, csBFile.Path keeps its earlier
            ' value, and Result stays True.
            If GSaleGSLGlobal_definst.GSL.GetSCashStateFilePath(alTrace) = True Then
                'Trace the creation of a new CashState
                csBFile.Path = alTrace
                Import.Trace(GGlobal.MMsg.GetTraceLabel(GDeclaration.ETraceMessage.ETMCreatingCS, True) & " " & csBFile.GetPrefix & " [" & CashState.AccountingDate.DateFormatString & "]")
            End If
        End If

        If Result = True Then
            'Add a new operation in S file for the transaction 1
            Transaction.OperationType = GSale.GDeclaration.EOperation.EOTransactionZ
            Transaction.TransactionCode = 1
			Transaction.InternalRef = 1
            ' The label is eight spaces followed by the first-transaction message.
            Transaction.Label.Value = New String(" "c, 8) & GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMFirstTransaction, False)
			
			'Add in S tables the transaction 1:old transactions not seen by Season
            Result = GSaleGSLGlobal_definst.GSL.AddNewUpdateSOperation(Transaction, 1, True)
        End If

        AddNew = Result
    End Function
	
	Public Function Delete(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Delete
		GGlobal.GGIMPI.Error.InitWithString("Non implémenté", GBasic.GDeclaration.EErrorLevel.EEMajor, "GWTCSCashState", "GWTInterface_Delete")
		Delete = False
	End Function
	
	Public Function Update(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Update
		GGlobal.GGIMPI.Error.InitWithString("Non implémenté", GBasic.GDeclaration.EErrorLevel.EEMajor, "GWTCSCashState", "GWTInterface_Update")
		Update = False
	End Function
	
	''' <summary>
	''' Defaults applied before fields are read: the accounting date is the current time
	''' (CleanObject later truncates it) and the desk is the current cash desk.
	''' </summary>
	Public Sub InitObject(ByRef O As Object) Implements GWTInterface.InitObject
        Dim CashState As GSCashState
        CashState = O

        CashState.AccountingDate.Value = Now
		CashState.CashDeskCode.Value = GGlobal.GGIMPI.CashDesk.Code.Value
	End Sub
	
	''' <summary>
	''' Maps three column codes onto the record. Any other code leaves the record unchanged and
	''' returns True.
	''' </summary>
	Public Function InitField(ByRef CurField As GColImp, ByRef O As Object) As Boolean Implements GWTInterface.InitField
        Dim CashState As GSCashState
        CashState = O

        InitField = True

        Select Case CurField.RefInfo_Code
            Case GDeclaration.ERefInfoCode.ERI_SCS_UserCode
                InitField = GWGlobal.SetFieldText(CurField, CashState.UserCode, True)
			Case GDeclaration.ERefInfoCode.ERI_SCS_CashDeskModelCode
                InitField = GWGlobal.SetFieldText(CurField, CashState.CashDeskModelCode, True)
			Case GDeclaration.ERefInfoCode.ERI_SCS_AccountingDate
                InitField = GWGlobal.SetFieldDate(CurField, CashState.AccountingDate)
		End Select
	End Function
End Class

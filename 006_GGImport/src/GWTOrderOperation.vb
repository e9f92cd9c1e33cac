' Imports sales-order lines (ticket purchases attached to an existing order) into the client
' database, one record at a time, through the import interface. InitObject sets defaults and
' clears three per-record flags; InitField maps each imported column onto the GSOOrder and may set
' those flags; CleanObject fills in anything still missing from the ticket, tax and price-group
' data; IsObjectValid rejects the record if any flag is still False; AddNew inserts it and then
' recomputes the parent order's total. Only inserts are accepted, so find, update and delete just
' log an error.
Option Explicit On

Imports GBasic
Imports GDeclaration
Imports GData
Imports GGCLient
Friend Class GWTOrderOperation
	Implements GWTInterface
	
	''' <summary>
	''' Per-record flags, reset in InitObject. They are set either when the imported file supplies
	''' the value (InitField) or when CleanObject manages to derive it. IsObjectValid reads the
	''' tax-rate and end-date flags, so a value that was neither supplied nor derived makes the
	''' record invalid.
	''' </summary>
	Private IsTaxRateKnown As Boolean 'cache : si vrai on connait la TVA
	Private IsMinUnitKnown As Boolean 'cache : si vrai on connait l'unité min tri
	Private IsEndDateKnown As Boolean
	
	Public Function GetBaseId() As String Implements GWTInterface.GetBaseId
		
		GetBaseId = "GGClient"
		
	End Function
	
	Public Function GetBaseType() As GBasic.GDeclaration.EDBDriverType Implements GWTInterface.GetBaseType
		
		GetBaseType = GGCLientGGCGlobal_definst.GGC.BaseType
		
	End Function
	
	Public Function FindObject(ByRef O As Object) As Boolean Implements GWTInterface.FindObject
		
		GGIMPI.Error.InitWithString("Non implémenté", GBasic.GDeclaration.EErrorLevel.EELError, "GWTOrderOperation", "GWTInterface_FindObject", "", "", 0, "")
		FindObject = False
		
	End Function
	
	''' <summary>
	''' Insert is the only operation accepted, which matches FindObject, Update and Delete logging
	''' "Non implémenté" and returning False.
	''' </summary>
	Public Function IsDataOperationAllowed(ByRef DataOperation As GDeclaration.EDataOperation) As Boolean Implements GWTInterface.IsDataOperationAllowed
		
		IsDataOperationAllowed = (DataOperation = EDataOperation.EDOInsert)
		
	End Function
	
	Public Function IsAllowed() As Boolean Implements GWTInterface.IsAllowed
		
		IsAllowed = GGIMPI.company.Allow("SCRMOrderManagement")
		
	End Function
	
	''' <summary>
	''' Looks up the ticket once by company, price group, code and usage, and uses it for several
	''' steps. The min unit, tax rate and end date are derived only when the file did not already
	''' supply them. The caller gets the result of the insert-number step, so earlier failures show
	''' up only through the flags checked in IsObjectValid.
	''' </summary>
	Public Function CleanObject(ByRef O As Object) As Boolean Implements GWTInterface.CleanObject
		
		'--------------------------------------------------------------------------------
		'Fonction spécifique - Complète l'objet avec toutes les valeurs necessaires
		' et définit des valeurs par défaut
		'--------------------------------------------------------------------------------
		Dim MyOrder As New GOrder
		Dim TicketFound As Boolean
		Dim MySOOrder2 As GSOOrder
		Dim MyTicket As New GTicket
		Dim MyAmount As New GBDouble
		Dim NewInsertNum As Integer
		Dim MyPriceGroup As New GPriceGroup
		
		MySOOrder2 = O
		CleanObject = True
		
		'renseigne le donnée libellé du ticket
		TicketFound = GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(MySOOrder2.TicketCompanyCode, MySOOrder2.PriceGroupCode, MySOOrder2.TicketCompanyCode, MySOOrder2.TicketCode, MySOOrder2.TicketUsage, MyTicket)
		
		'Suppose L'unité min du ticket dans le fichier est toujours rempli
		'->Calcul automatique évite une recherche du ticket
		If Not IsMinUnitKnown And TicketFound Then
			' Overwrites only when no column set IsMinUnitKnown; a min unit from
			' ERI_Ticket_FullCode does not set the flag, so that value is replaced here whenever
			' the ticket is found.
			MySOOrder2.TicketMinUnit = MyTicket.MinUnit
			IsMinUnitKnown = True
		End If
		
		If TicketFound Then
			MySOOrder2.TicketLabel.Value = MyTicket.Label.Value
		End If
		
		'ajoute le montant unitaire du ticket
		If MySOOrder2.Quantity <> 0 Then
			' Unit price uses the absolute quantity so that returns keep the sign of the amount,
			' for example Amount 30 and Quantity -3 give 10. A quantity of 0 leaves the price
			' untouched and is rejected later in IsObjectValid.
			MySOOrder2.TicketPrice.Value = (MySOOrder2.Amount.Value / System.Math.Abs(MySOOrder2.Quantity))
		End If
		
		'nettoie les dates d'effet et de fin du ticket
		MySOOrder2.StartValidityDate.Value = MySOOrder2.StartValidityDate.StartOfDay()
		' Both validity dates are cut back to the start of their day before the end date is
		' computed from them.
		MySOOrder2.EndValidityDate.Value = MySOOrder2.EndValidityDate.StartOfDay()
		
		If Not IsTaxRateKnown And TicketFound Then
			' The tax rate is taken as of the time of import (Now), not as of the ticket's start
			' date; on failure, IsTaxRateKnown stays False.
			CleanObject = GDataGDGlobal_definst.GD.FindTaxRate(MySOOrder2.TicketCompanyCode, MyTicket.TaxCode, New GBasic.GBDate(Now), MySOOrder2.TaxRate)
			If Not CleanObject Then GGIMPI.Error.InitWithString(MMsg.GetGlobalErrMessage(EErrGlobal.EGEErrTaxRateNotFound, True), GBasic.GDeclaration.EErrorLevel.EELError, "GWTSOperation", "CleanSOperation", "TaxCode=" & MyTicket.TaxCode.Value, "", 0, "")
			IsTaxRateKnown = CleanObject
		End If
		
		If Not IsEndDateKnown And TicketFound Then
			CleanObject = GDataGDGlobal_definst.GD.FindPriceGroup(MySOOrder2.TicketCompanyCode, MySOOrder2.PriceGroupCode, MyPriceGroup)
			' The end date is computed from the price group, start date and usage; failing either
			' lookup leaves IsEndDateKnown False.
			If CleanObject Then CleanObject = MyTicket.CalculateStopValidityDateInPG(MyPriceGroup, MySOOrder2.StartValidityDate, MySOOrder2.TicketUsage, MySOOrder2.EndValidityDate)
			IsEndDateKnown = CleanObject
		End If
		
		' This assignment replaces whatever CleanObject held before, so only a missing parent
		' order fails the clean step directly.
		CleanObject = GetNewInsertNum(MySOOrder2, NewInsertNum)
		
		If CleanObject Then
			' CShort raises an overflow error if the count plus one exceeds 32767.
			MySOOrder2.InsertNum = CShort(NewInsertNum)
		End If
		
	End Function
	
	''' <summary>
	''' Each check runs only while the previous ones passed, so the first failure decides which
	''' validity error the Validator records.
	''' </summary>
	Public Function IsObjectValid(ByRef O As Object) As Boolean Implements GWTInterface.IsObjectValid
		
		Dim MySOOrder As GSOOrder
		
		MySOOrder = O
		
		IsObjectValid = True
		
		If IsObjectValid Then IsObjectValid = Validator.IsPriceGroupValid(MySOOrder.PriceGroupCode.Value)
		If IsObjectValid Then IsObjectValid = Validator.IsTicketCodeValid(MySOOrder.TicketCode.Value, MySOOrder.TicketMinUnit)
		If IsObjectValid Then IsObjectValid = Validator.IsFieldValid(MySOOrder.TicketUsage > 0, GValidator.EErrValidity.EEVInvalidUsage, "Usage=" & CStr(MySOOrder.TicketUsage))
		If IsObjectValid Then IsObjectValid = Validator.IsFieldValid(MySOOrder.Quantity <> 0, GValidator.EErrValidity.EEVInvalidQuantity, "Quantity=" & CStr(MySOOrder.Quantity))
		' Both values must have come either from the file or from CleanObject.
		If IsObjectValid Then IsObjectValid = Validator.IsFieldValid(IsTaxRateKnown, GValidator.EErrValidity.EEVMissingTaxRate, "")
		If IsObjectValid Then IsObjectValid = Validator.IsFieldValid(IsEndDateKnown, GValidator.EErrValidity.EEVMissingEndDate, "")
		
	End Function
	
	Public Function EndRun() As Boolean Implements GWTInterface.EndRun
		
		EndRun = True
		
	End Function
	
	Public Function BeginTransaction() As Boolean Implements GWTInterface.BeginTransaction
		
		BeginTransaction = GGCLientGGCGlobal_definst.GGC.BeginTransaction
		
	End Function
	
	Public Function EndTransaction(ByRef commit As Boolean) As Boolean Implements GWTInterface.EndTransaction
		
		EndTransaction = GGCLientGGCGlobal_definst.GGC.EndTransaction(commit)
		
	End Function
	
	Public Function EndExtract() As Boolean Implements GWTInterface.EndExtract
		
		EndExtract = True
		
	End Function
	
	Public Function BeginExtract(ByRef Import As GImport) As Boolean Implements GWTInterface.BeginExtract
		
		BeginExtract = True
		
	End Function
	
	Public Function GetNewObject() As Object Implements GWTInterface.GetNewObject
		
		GetNewObject = New GSOOrder
		
	End Function
	
	''' <summary>
	''' Rejects a duplicate ExternalRef in the order's company, inserts the line, then rewrites the
	''' parent order's total, all under the same GCommit flag.
	''' </summary>
	Public Function AddNew(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.AddNew
		
		'------------------------------------------------------------------------------------
		'Fonction spécifique - Insère le commande vente dans la base
		'------------------------------------------------------------------------------------
		Dim MyOrder As New GSOOrder
		Dim MySOOrder As GSOOrder
		Dim W_Success As Boolean
		Dim ExistObject As Boolean
		
		MySOOrder = O
		W_Success = False
		ExistObject = False
		
		' A blank ExternalRef skips the duplicate check entirely, so such lines are always
		' inserted.
		If Trim(MySOOrder.ExternalRef.Value) <> "" Then
			
			'  Recherche sur la composante ExternalRef
			ExistObject = MyOrder.FindFromExternalRef(MySOOrder.CompanyCode, MySOOrder.ExternalRef)
			
			If ExistObject Then
				' A duplicate leaves W_Success False, so the method returns False with Info set to
				' "ObjDuplicated" for the caller.
				GBasicGBGlobal_definst.GB.Error.Info = "ObjDuplicated"
			End If
			
		End If
		
		If Not ExistObject Then
			W_Success = MySOOrder.AddNew(GCommit)
		End If
		
		If W_Success Then
			' Runs only after a successful insert, so the recomputed total includes the new line.
			W_Success = UpdateOrderTotalAmount(MySOOrder, GCommit)
		End If
		
		AddNew = W_Success
		
	End Function
	
	Public Function Delete(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Delete
		
		GGIMPI.Error.InitWithString("Non implémenté", GBasic.GDeclaration.EErrorLevel.EELError, "GWTOrderOperation", "GWTInterface_Delete", "", "", 0, "")
		Delete = False
		
	End Function
	
	Public Function Update(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Update
		
		GGIMPI.Error.InitWithString("Non implémenté", GBasic.GDeclaration.EErrorLevel.EELError, "GWTOrderOperation", "GWTInterface_Update", "", "", 0, "")
		Update = False
		
	End Function
	
	''' <summary>
	''' Must run before InitField for each record because it clears the three flags that InitField
	''' and CleanObject rely on.
	''' </summary>
	Public Sub InitObject(ByRef O As Object) Implements GWTInterface.InitObject
		
		' ------------------------------------------------------------------------------
		' Fonction spécifique - Initialise l'objet GSOOrder avec les valeurs par défaut
		' Il est impossible de le faire savoir la définition de champs
		' ------------------------------------------------------------------------------
		Dim MySOOrder As GSOOrder
		
		MySOOrder = O
		
		MySOOrder.CompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
		MySOOrder.InternalRef = GBasicGBGlobal_definst.GB.InternalRef
		MySOOrder.TicketMinUnit = 0
		MySOOrder.TicketUsage = 0
		MySOOrder.MainCurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
		MySOOrder.MainInternalRef = 0
		
		IsTaxRateKnown = False
		IsMinUnitKnown = False
		IsEndDateKnown = False
		
	End Sub
	
	''' <summary>
	''' Finds the parent order, counts its lines and adds one; for example, 4 existing lines give 5.
	''' A missing order logs EGEErrObjectNotFound and returns False.
	''' </summary>
	Private Function GetNewInsertNum(ByRef SOOrder As GSOOrder, ByRef NumInsert As Integer) As Boolean
		
		' ------------------------------------------------------------------------------
		'Fonction spécifique - renvoie un nouvel InsertNum : le dernier existant + 1
		'retourne faux sur erreur ou si la commande n'est pas trouvée en base
		' ------------------------------------------------------------------------------
		Dim MyOrder As New GOrder
		Dim W_Success As Boolean
		
		W_Success = MyOrder.Find(SOOrder.WorkTable, SOOrder.OrderCompanyCode, SOOrder.Order_Code)
		
		If Not W_Success Then GGIMPI.Error.InitWithString(MMsg.GetGlobalErrMessage(EErrGlobal.EGEErrObjectNotFound, True), GBasic.GDeclaration.EErrorLevel.EELError, "GWTOrderOperation", "GetNewInsertNum", "Order.Code=" & SOOrder.Order_Code.Value, "", 0, "")
		
		If W_Success Then
			W_Success = MyOrder.CountSOOrder(NumInsert, False)
			' The increment happens even if CountSOOrder fails, but the False result still stops
			' CleanObject from using the number.
			NumInsert = NumInsert + 1
		End If
		
		GetNewInsertNum = W_Success
		
	End Function
	
	''' <summary>
	''' Re-reads the parent order, recalculates its total from its lines and saves it; each step
	''' runs only if the previous one succeeded.
	''' </summary>
	Private Function UpdateOrderTotalAmount(ByRef SOOrder As GSOOrder, ByRef GCommit As Boolean) As Boolean
		
		Dim MyOrder As New GOrder
		Dim MyAmount As New GBDouble
		Dim W_Success As Boolean
		
		W_Success = MyOrder.Find(SOOrder.WorkTable, SOOrder.OrderCompanyCode, SOOrder.Order_Code)
		
		If Not W_Success Then
			GGIMPI.Error.InitWithString(MMsg.GetGlobalErrMessage(EErrGlobal.EGEErrObjectNotFound, True), GBasic.GDeclaration.EErrorLevel.EELError, "GWTOrderOperation", "UpdateOrderTotalAmount", "Order.Code=" & SOOrder.Order_Code.Value, "", 0, "")
		End If
		
		If W_Success Then
			W_Success = MyOrder.CalculateTotalAmount(MyAmount)
		End If
		If W_Success Then
			MyOrder.TotalAmount.Value = MyAmount.Value
			W_Success = MyOrder.Update(GCommit)
		End If
		
		UpdateOrderTotalAmount = W_Success
		
	End Function
	
	''' <summary>
	''' Dispatches on the column's RefInfo_Code; columns not listed fall through and leave InitField
	''' True, so unknown columns are ignored.
	''' </summary>
	Public Function InitField(ByRef CurField As GColImp, ByRef O As Object) As Boolean Implements GWTInterface.InitField
		
		'------------------------------------------------------------------------------------
		'Fonction spécifique - Complète l'objet en cours de chargement avec les données de CurField
		'------------------------------------------------------------------------------------
		Dim MyShort As Short
		Dim MySOOrder As GSOOrder
		Dim MyOrder2 As New GSOOrder
		Dim MyClient2 As New GClient
		Dim MyOrder3 As New GOrder
		Dim MyTicket As New GTicket
		
		MySOOrder = O
		InitField = True
		
		Select Case CurField.RefInfo_Code
			
			Case ERefInfoCode.ERI_Order_Code
				InitField = SetFieldText(CurField, MySOOrder.Order_Code, True)
				
			Case ERefInfoCode.ERI_CLI_Code
				InitField = SetFieldText(CurField, MySOOrder.Client_Code, True)
				
			Case ERefInfoCode.ERI_SO_MainExternalRef
				' "0" or empty means no main order, which leaves MainInternalRef at the 0 set by
				' InitObject.
				If CurField.Value.Value <> "0" And CurField.Value.Value <> "" Then
					InitField = MyOrder2.FindFromExternalRef(GGIMPI.Cashier.CompanyCode, CurField.Value)
					If Not InitField Then GGIMPI.Error.InitWithString(MMsg.GetGlobalErrMessage(EErrGlobal.EGEErrObjNotFoundFromRef, True), GBasic.GDeclaration.EErrorLevel.EELError, "GWTOrderOperation", "GWTInterface_InitField", "Ref=" & CurField.Value.Value, "", 0, "")
					If InitField Then MySOOrder.MainInternalRef = MyOrder2.InternalRef
				End If
				
			Case ERefInfoCode.ERI_SO_ExternalRef
				InitField = SetFieldText(CurField, MySOOrder.ExternalRef, True)
				
			Case ERefInfoCode.ERI_CLI_ExternalRef
				' With an empty reference the lookup is skipped and InitField stays True, so
				' Client_Code becomes empty.
				MyClient2.Code.Value = ""
				If CurField.Value.Value <> "" Then InitField = GGCLientGGCGlobal_definst.GGC.FindClientFromRef(GGIMPI.Cashier.CompanyCode, CurField.Value, MyClient2)
				If InitField Then
					MySOOrder.Client_Code.Value = MyClient2.Code.Value
					MySOOrder.ClientCompanyCode.Value = MyClient2.CompanyCode.Value
				End If
				
			Case ERefInfoCode.ERI_Order_ExternalRef
				' The parent order is resolved by reference within the cashier's company; its code
				' and company later drive GetNewInsertNum and UpdateOrderTotalAmount.
				InitField = MyOrder3.FindFromRef(, GGIMPI.Cashier.CompanyCode, CurField.Value)
				If Not InitField Then GGIMPI.Error.InitWithString(MMsg.GetGlobalErrMessage(EErrGlobal.EGEErrObjNotFoundFromRef, True), GBasic.GDeclaration.EErrorLevel.EELError, "GWTOrderOperation", "GWTInterface_InitField", "Ref=" & CurField.Value.Value, "", 0, "")
				If InitField Then
					MySOOrder.Order_Code.Value = MyOrder3.Code.Value
					MySOOrder.OrderCompanyCode.Value = MyOrder3.CompanyCode.Value
				End If
				
			Case ERefInfoCode.ERI_Ticket_ShortCode
				InitField = SetFieldText(CurField, MySOOrder.TicketCode, True)
				MySOOrder.TicketCompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
				
			Case ERefInfoCode.ERI_Ticket_Usage
				InitField = SetFieldNum(CurField, MyShort)
				If InitField Then
					MySOOrder.TicketUsage = MyShort
				End If
				
			Case ERefInfoCode.ERI_Ticket_MinUnit
				InitField = SetFieldNum(CurField, MyShort)
				If InitField Then
					MySOOrder.TicketMinUnit = MyShort
					' Marks the min unit as supplied so CleanObject keeps it instead of taking the
					' ticket's.
					IsMinUnitKnown = True
				End If
				
			Case ERefInfoCode.ERI_Ticket_StartValidityDate
				InitField = SetFieldDate(CurField, MySOOrder.StartValidityDate)
				
			Case ERefInfoCode.ERI_Ticket_EndValidityDate
				InitField = SetFieldDate(CurField, MySOOrder.EndValidityDate)
				' A parsed end date stops CleanObject from recomputing it from the price group.
				IsEndDateKnown = InitField
				
			Case ERefInfoCode.ERI_SO_TaxRate
				InitField = SetFieldNum(CurField, MySOOrder.TaxRate)
				' A parsed rate stops CleanObject from looking one up.
				IsTaxRateKnown = InitField
				
			Case ERefInfoCode.ERI_SO_Quantity
				InitField = SetFieldNum(CurField, MyShort)
				If InitField Then
					MySOOrder.Quantity = MyShort
				End If
				
			Case ERefInfoCode.ERI_SO_Amount
				InitField = SetFieldNum(CurField, MySOOrder.Amount)
				
			Case ERefInfoCode.ERI_SO_PriceGroupCode
				InitField = SetFieldText(CurField, MySOOrder.PriceGroupCode, True)
				
			Case ERefInfoCode.ERI_SO_Deposit
				InitField = SetFieldBoolean(CurField, MySOOrder.Deposit)
				
			Case ERefInfoCode.ERI_Ticket_FullCode
				' The numeric part read by SetFieldTicket is stored as the min unit here, while in
				' ERI_Ticket_UsageCode it is stored as the usage.
				InitField = SetFieldTicket(CurField, MySOOrder.TicketCode, MyShort)
				If InitField Then
					MySOOrder.TicketMinUnit = MyShort
					MySOOrder.TicketCompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
				End If
				
			Case ERefInfoCode.ERI_Ticket_UsageCode
				InitField = SetFieldTicket(CurField, MySOOrder.TicketCode, MyShort)
				If InitField Then
					MySOOrder.TicketUsage = MyShort
					MySOOrder.TicketCompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
				End If
				
				' The ticket is then looked up without a price group to fill in its min unit; if
				' it is not found, the column fails.
				If InitField Then InitField = GDataGDGlobal_definst.GD.FindTicketWithoutKey(MySOOrder.TicketCompanyCode, MySOOrder.TicketCode, MySOOrder.TicketUsage, MyTicket)
				If InitField Then
					MySOOrder.TicketMinUnit = MyTicket.MinUnit
				End If
				
		End Select
		
	End Function
End Class

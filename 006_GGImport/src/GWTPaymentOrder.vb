' Imports payment orders into the client database through the same import interface, one record
' per row. InitObject presets company, main currency, payment date and a null end date. InitField
' overwrites these from the file's columns, and CleanObject copies the amount into CurrencyAmount
' for main-currency payments. IsObjectValid checks the code format, payment type and, for foreign
' currencies only, the currency. AddNew inserts the record only when no payment order already has
' the same external reference; update, delete and find are rejected.
Option Explicit On

Imports GBasic
Imports GDeclaration
Imports GData
Imports GGCLient
Friend Class GWTPaymentOrder
	Implements GWTInterface
	
	Public Function GetBaseId() As String Implements GWTInterface.GetBaseId
		
		GetBaseId = "GGClient"
		
	End Function
	
	Public Function GetBaseType() As GBasic.GDeclaration.EDBDriverType Implements GWTInterface.GetBaseType
		
		GetBaseType = GGCLientGGCGlobal_definst.GGC.BaseType
		
	End Function
	
	Public Function FindObject(ByRef O As Object) As Boolean Implements GWTInterface.FindObject
		
		GGIMPI.Error.InitWithString("Non implémenté", GBasic.GDeclaration.EErrorLevel.EELError, "GWTPaymentOrder", "GWTInterface_FindObject", "", "", 0, "")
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
	
	Public Function CleanObject(ByRef O As Object) As Boolean Implements GWTInterface.CleanObject
		
		'--------------------------------------------------------------------------------
		'Fonction spécifique - Complète l'objet avec toutes les valeurs necessaires
		' et définit des valeurs par défaut
		'--------------------------------------------------------------------------------
		Dim MyPaymantOrder As GPaymentOrder
		MyPaymantOrder = O
		
		CleanObject = True
		
		' In the main currency both amounts must match, so any imported CurrencyAmount is replaced
		' by Amount; foreign-currency rows keep the value from the file.
		If MyPaymantOrder.CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value Then
			MyPaymantOrder.CurrencyAmount.Value = MyPaymantOrder.Amount.Value
		End If
		
	End Function
	
	Public Function IsObjectValid(ByRef O As Object) As Boolean Implements GWTInterface.IsObjectValid
		
		Dim MyPaymentOrder As GPaymentOrder
		
		MyPaymentOrder = O
		
		IsObjectValid = True
		
		' The code must be exactly 14 characters and numeric, so "12345678901234" passes while 13
		' digits or any letters fail.
		If IsObjectValid Then IsObjectValid = Validator.IsFieldValid(IsNumeric(MyPaymentOrder.Code.Value) And Len(MyPaymentOrder.Code.Value) = 14, GValidator.EErrValidity.EEVInvalidPaymentOrdertCode, MyPaymentOrder.Code.Value)
		If IsObjectValid Then IsObjectValid = Validator.IsPaymentTypeValid(MyPaymentOrder.PaymentTypeCode.Value)
		' Main-currency rows skip the currency check because that currency is taken as known.
		If IsObjectValid And MyPaymentOrder.CurrencyCode.Value <> GDataGDGlobal_definst.GD.MainCurrency.Code.Value Then IsObjectValid = Validator.IsCurrencyValid(MyPaymentOrder.CurrencyCode.Value)
		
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
		
		GetNewObject = New GPaymentOrder
		
	End Function
	
	''' <summary>
	''' A non-blank ExternalRef already used in the cashier's company is refused with Info set to
	''' "ObjDuplicated" and a False result; otherwise the record inserts itself under GCommit.
	''' </summary>
	Public Function AddNew(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.AddNew
		
		'------------------------------------------------------------------------------------
		'Fonction spécifique - Insère l'ordre de paiement dans la base
		'------------------------------------------------------------------------------------
		Dim MyOrder As New GPaymentOrder
		Dim MyPaymentOrder As GPaymentOrder
		Dim W_Success As Boolean
		Dim ExistObject As Boolean
		
		MyPaymentOrder = O
		W_Success = False
		ExistObject = False
		
		If Trim(MyPaymentOrder.ExternalRef.Value) <> "" Then
			
			'  Recherche sur la composante ExternalRef
			ExistObject = MyOrder.FindFromRef(, GGIMPI.Cashier.CompanyCode, MyPaymentOrder.ExternalRef)
			
			If ExistObject Then
				GBasicGBGlobal_definst.GB.Error.Info = "ObjDuplicated"
			End If
			
		End If
		
		If Not ExistObject Then
			W_Success = MyPaymentOrder.AddNew(GCommit)
		End If
		
		AddNew = W_Success
		
	End Function
	
	Public Function Delete(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Delete
		
		GGIMPI.Error.InitWithString("Non implémenté", GBasic.GDeclaration.EErrorLevel.EELError, "GWTPaymentOrder", "GWTInterface_Delete", "", "", 0, "")
		Delete = False
		
	End Function
	
	Public Function Update(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Update
		
		GGIMPI.Error.InitWithString("Non implémenté", GBasic.GDeclaration.EErrorLevel.EELError, "GWTPaymentOrder", "GWTInterface_Update", "", "", 0, "")
		Update = False
		
	End Function
	
	''' <summary>
	''' Defaults hold until a column overrides them: currency falls back to the main currency and
	''' the payment date to the moment of import.
	''' </summary>
	Public Sub InitObject(ByRef O As Object) Implements GWTInterface.InitObject
		
		' ------------------------------------------------------------------------------
		' Fonction spécifique - Initialise l'objet GPaymentOrder avec les valeurs par défaut
		' Il est impossible de le faire savoir la définition de champs
		' ------------------------------------------------------------------------------
		Dim MyPaymentOrder As GPaymentOrder
		
		MyPaymentOrder = O
		
		MyPaymentOrder.CompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
		MyPaymentOrder.WorkTable = 0
		MyPaymentOrder.MainCurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
		MyPaymentOrder.MainCurrency_CompanyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value
		MyPaymentOrder.CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
		MyPaymentOrder.Currency_CompanyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value
		MyPaymentOrder.Payment_CompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
		MyPaymentOrder.PaymentDate.Value = Now
		MyPaymentOrder.EndValidityDate.SetDateNull()
		
	End Sub
	
	''' <summary>
	''' Dispatches on the column's RefInfo_Code; unlisted columns leave InitField True and are
	''' ignored.
	''' </summary>
	Public Function InitField(ByRef CurField As GColImp, ByRef O As Object) As Boolean Implements GWTInterface.InitField
		
		Dim MyClient As New GClient
		Dim MyPaymentOrder As GPaymentOrder
		
		MyPaymentOrder = O
		
		InitField = True
		
		Select Case CurField.RefInfo_Code
			
			Case ERefInfoCode.ERI_CLI_Code
				InitField = SetFieldText(CurField, MyPaymentOrder.Client_Code, True)
				
			Case ERefInfoCode.ERI_CLI_ExternalRef
				' Unlike the order-line import, an empty reference is still looked up, so whether
				' it fails depends on FindClientFromRef; only the client code is copied.
				InitField = GGCLientGGCGlobal_definst.GGC.FindClientFromRef(GGIMPI.Cashier.CompanyCode, CurField.Value, MyClient)
				If InitField Then
					MyPaymentOrder.Client_Code.Value = MyClient.Code.Value
				End If
				
			Case ERefInfoCode.ERI_PORD_Code
				InitField = SetFieldText(CurField, MyPaymentOrder.Code, True)
				
			Case ERefInfoCode.ERI_PORD_ExternalRef
				InitField = SetFieldText(CurField, MyPaymentOrder.ExternalRef, True)
				
			Case ERefInfoCode.ERI_PORD_PaymentTypeCode
				InitField = SetFieldText(CurField, MyPaymentOrder.PaymentTypeCode, True)
				
			Case ERefInfoCode.ERI_PORD_Amount
				InitField = SetFieldNum(CurField, MyPaymentOrder.Amount)
				
			Case ERefInfoCode.ERI_PORD_PaymentDate
				InitField = SetFieldDate(CurField, MyPaymentOrder.PaymentDate)
				
			Case ERefInfoCode.ERI_PORD_Comment
				InitField = SetFieldText(CurField, MyPaymentOrder.Comment, True)
				
			Case ERefInfoCode.ERI_PORD_CurrencyAmount
				InitField = SetFieldNum(CurField, MyPaymentOrder.CurrencyAmount)
				
			Case ERefInfoCode.ERI_PORD_CurrencyCode
				InitField = SetFieldText(CurField, MyPaymentOrder.CurrencyCode, True)
				
		End Select
		
	End Function
End Class

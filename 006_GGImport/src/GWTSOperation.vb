' Imports sale operation rows (sales, cancellations, payments) into the cash-state sale base,
' adding only new records. BeginExtract needs a connected cash state and seeds a running internal
' reference from the last stored operation. For each record, InitObject sets defaults, takes the
' next reference and resets per-record state, then InitField fills fields column by column.
' CleanObject then resolves the ticket, derives prices, signs, labels and tax rate, and
' IsObjectValid and AddNew follow. The SD refs, the tax-rate flag and Ticket carry values from
' InitField to CleanObject, so that order of calls matters.
Option Explicit On

Imports GSale.GDeclaration
Imports GData.GDeclaration
Imports GBasic.GDeclaration

Friend Class GWTSOperation

	Implements GWTInterface

    ''' <summary>
    ''' Next internal reference to hand out. BeginExtract seeds it with the last stored operation's
    ''' InternalRef + 1, and InitObject assigns it and then advances it.
    ''' </summary>
    Private curInternalRef As Double
    ''' <summary>
    ''' Set to 1 by BeginExtract and copied unchanged into every record by InitObject.
    ''' </summary>
    Private curTransactionCode As Integer
    ''' <summary>
    ''' SD reference from the left-ref column, or -1 when absent. InitObject resets it per record
    ''' and CleanObject uses it to find the ticket.
    ''' </summary>
    Private DTLSDRefLeft As Integer
    Private DTLSDRefRight As Integer
    ''' <summary>
    ''' Ticket found by the last lookup in CleanObject or InitField (UsageCode). Its MinUnit and
    ''' TaxCode are read later; BeginExtract creates it and EndRun releases it.
    ''' </summary>
    Private Ticket As GData.GTicket
    ''' <summary>
    ''' True once the record's tax rate is set, either from the TaxRate column or by CleanObject's
    ''' lookup. It is reset per record in InitObject.
    ''' </summary>
    Private IsTaxRateKnown As Boolean

    Public Function GetBaseId() As String Implements GWTInterface.GetBaseId

        GetBaseId = "GSale"

    End Function

    Public Function GetBaseType() As GBasic.GDeclaration.EDBDriverType Implements GWTInterface.GetBaseType

        GetBaseType = GBasic.GDeclaration.EDBDriverType.EDBDTDralavexDB

    End Function

    Public Function FindObject(ByRef O As Object) As Boolean Implements GWTInterface.FindObject

        GGlobal.GGIMPI.Error.InitWithString("Non implémenté", EErrorLevel.EELError, "GWTSOperation", "GWTInterface_FindObject", "", "", 0, "")
        FindObject = False

    End Function

    ''' <summary>
    ''' Only inserts are accepted, which matches Update and Delete returning False.
    ''' </summary>
    Public Function IsDataOperationAllowed(ByRef DataOperation As GDeclaration.EDataOperation) As Boolean Implements GWTInterface.IsDataOperationAllowed

        IsDataOperationAllowed = (DataOperation = GDeclaration.EDataOperation.EDOInsert)

    End Function

    Public Function IsAllowed() As Boolean Implements GWTInterface.IsAllowed

        IsAllowed = True

    End Function

    Public Function EndRun() As Boolean Implements GWTInterface.EndRun

        Ticket = Nothing
        EndRun = True

    End Function

    Public Function BeginTransaction() As Boolean Implements GWTInterface.BeginTransaction

        BeginTransaction = True

    End Function

    ''' <summary>
    ''' On rollback, drops the cash-state connection and deletes its file. On commit it does nothing
    ''' and always returns True.
    ''' </summary>
    Public Function EndTransaction(ByRef commit As Boolean) As Boolean Implements GWTInterface.EndTransaction

        Dim File As GBasic.GBasicFile = New GBasic.GBasicFile
        Dim SCashStateFilePath As String = ""

        ' The path is only fetched when the transaction is not committed and the cash state is
        ' connected. If the path can't be obtained, nothing is disconnected or deleted.
        If (Not commit And GSaleGSLGlobal_definst.GSL.IsSCashStateConnected() AndAlso GSaleGSLGlobal_definst.GSL.GetSCashStateFilePath(SCashStateFilePath)) Then

            Call GSaleGSLGlobal_definst.GSL.DisconnectSCashState()

            ' The file is deleted only after the disconnect and a 500 ms pause.
            Call GBasicGBGlobal_definst.GB.FSystem.Sleep(500)
            File.Path = SCashStateFilePath
            Call File.Delete()

        End If

        EndTransaction = True

    End Function

    Public Function EndExtract() As Boolean Implements GWTInterface.EndExtract

        EndExtract = True

    End Function

    ''' <summary>
    ''' Fails with an error message when no cash state is connected. If FindLastOperation fails it
    ''' returns False without adding a message of its own.
    ''' </summary>
    Public Function BeginExtract(ByRef Import As GImport) As Boolean Implements GWTInterface.BeginExtract

        Dim SO As GSale.GSOperation

        SO = New GSale.GSOperation
        Ticket = New GData.GTicket

        BeginExtract = GSaleGSLGlobal_definst.GSL.IsSCashStateConnected()
        If (Not BeginExtract) Then

            GGlobal.GGIMPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrSCSNotConnected, True), EErrorLevel.EELError, "GWTSOperation", "GWTInterface_BeginExtract", "", "", 0, "")

        End If

        If (BeginExtract) Then BeginExtract = GSaleGSLGlobal_definst.GSL.FindLastOperation(SO)
        If (BeginExtract) Then

            ' For example, a last stored InternalRef of 41 gives 42 to the first imported record.
            curInternalRef = CDbl((SO.InternalRef + 1))
            curTransactionCode = 1

        End If

    End Function

    Public Function GetNewObject() As Object Implements GWTInterface.GetNewObject

        GetNewObject = New GSale.GSOperation

    End Function

    Public Function AddNew(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.AddNew

        Dim CurRecord As GSale.GSOperation = O

        ' The record and GCommit go straight to the sale layer with a fixed second argument of 1.
        AddNew = GSaleGSLGlobal_definst.GSL.AddNewUpdateSOperation(CurRecord, 1, GCommit)

    End Function

    ''' <summary>
    ''' Completes a record after its fields are read. It resolves the ticket from SD refs, derives
    ''' the unit price, validity dates and tax rate for sales, flips signs for cancellations, maps
    ''' reserved types and builds labels. Returns False when a lookup fails.
    ''' </summary>
    Public Function CleanObject(ByRef O As Object) As Boolean Implements GWTInterface.CleanObject

        Dim Label As GBasic.GBString = New GBasic.GBString
        Dim Usage As Short
        Dim SO As GSale.GSOperation = O
        Dim Ret As Boolean
        Dim G7LinkAns As GSDControl.GDeclaration.FindG7LinkAnswer
        Dim G7LinkLine As GBasic.GTicketCodeUsage

        Ret = True
        ' The lookup runs only when at least one SD ref column was read; both stay -1 otherwise.
        If ((DTLSDRefLeft <> -1) Or (DTLSDRefRight <> -1)) Then

            ' Note the argument order: right ref first, then left.
            G7LinkAns = GSDControlGSDGlobal_definst.GGSDC.FindG7Link(DTLSDRefRight, DTLSDRefLeft)
            Ret = G7LinkAns.Success
            If (Ret) Then

                ' Only the first ticket of the answer is used; its code and usage pick the ticket
                ' in the cashier's company.
                G7LinkLine = CType(G7LinkAns.Tickets, List(Of GBasic.GTicketCodeUsage))(0)
                Ret = GDataGDGlobal_definst.GD.FindTicketWithoutKey(GGIMPI.Cashier.CompanyCode, New GBasic.GBString(G7LinkLine.Code), G7LinkLine.Usage, Ticket)
                Usage = G7LinkLine.Usage
                G7LinkLine = Nothing

            End If

            If (Not Ret) Then

                GGlobal.GGIMPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrTicketNotFoundFromSDRef, True), EErrorLevel.EELError, "GWTSOperation", "CleanSOperation", "SDRefLeft=" & DTLSDRefLeft & ", SDRefRight=" & DTLSDRefRight, "", 0, "")

            End If

            ' The ticket's code and min unit replace any values read from columns, and the usage
            ' comes from the link.
            If (Ret) Then

                SO.TicketCode.Value = Ticket.Code.Value
                SO.TicketMinUnit = Ticket.MinUnit
                SO.Usage = Usage

            End If

        End If

        If (Ret) Then

            If (GSaleGSLGlobal_definst.GSL.IsSaleOperation(SO.OperationType)) Then

                ' A zero quantity leaves TicketPrice untouched rather than dividing by zero.
                If (SO.Quantity <> 0) Then

                    ' Unit price is taken from the absolute quantity. For example, Amount 30 with
                    ' Quantity -3 gives 10, rounded to the main currency's precision.
                    SO.TicketPrice.Value = GDataGDGlobal_definst.GD.MainCurrency.RoundCurrencyPrecision(SO.Amount.Value / System.Math.Abs(SO.Quantity))

                End If

                SO.CurrencyAmount.Value = SO.Amount.Value
                ' Missing validity dates default to the configured start and end dates. Both are
                ' then cut to the start of their day.
                If (SO.EndValidityDate.DateIsNull()) Then
                    SO.EndValidityDate.Value = GDataGDGlobal_definst.GD.GDConfig.EndDate.Value
                End If
                If (SO.StartValidityDate.DateIsNull()) Then
                    SO.StartValidityDate.Value = GDataGDGlobal_definst.GD.GDConfig.StartDate.Value
                End If

                SO.EndValidityDate.Value = SO.EndValidityDate.StartOfDay()
                SO.StartValidityDate.Value = SO.StartValidityDate.StartOfDay()

                ' Looked up only when no TaxRate column was read. It uses Ticket.TaxCode as left
                ' by the last ticket lookup and today's date.
                If (Not IsTaxRateKnown) Then

                    Ret = GDataGDGlobal_definst.GD.FindTaxRate(SO.TicketCompanyCode, Ticket.TaxCode, New GBasic.GBDate(Now()), SO.TaxRate)
                    If (Not Ret) Then

                        Call GGlobal.GGIMPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrTaxRateNotFound, True), EErrorLevel.EELError, "GWTSOperation", "CleanSOperation", "TaxCode=" & Ticket.TaxCode.Value, "", 0, "")

                    End If
                    ' On failure the steps below still run, but CleanObject returns False.
                    IsTaxRateKnown = Ret

                End If

            End If

            ' Cancellations are stored with negated amounts and quantity, so an imported Amount of
            ' 25 becomes -25.
            If (GSaleGSLGlobal_definst.GSL.IsCancelOperation(SO.OperationType)) Then

                SO.Amount.Value = -SO.Amount.Value
                SO.CurrencyAmount.Value = -SO.CurrencyAmount.Value
                SO.Difference.Value = -SO.Difference.Value
                SO.Quantity = CShort(-SO.Quantity)

            End If

            ' This mapping runs after the sign step, so that step tests the type as imported. Four
            ' reserved cancel types are turned into their base types.
            Select Case SO.OperationType

                Case EOperation.EOPReservedForCancelFee

                    SO.OperationType = EOperation.EOPFee

                Case EOperation.EOPReservedForCancelGoods

                    SO.OperationType = EOperation.EOPGoods

                Case EOperation.EOPReservedForCancelSPurchase

                    SO.OperationType = EOperation.EOPSmartPurchase

                Case EOperation.EOPReservedForCancelSSubscribe

                    SO.OperationType = EOperation.EOPSmartSubscribe

            End Select

            ' For payments, the label is the payment type code.
            If (GSaleGSLGlobal_definst.GSL.IsPaymentOperation(SO.OperationType)) Then

                SO.Label.Value = SO.PaymentTypeCode.Value

            End If
            If (GSaleGSLGlobal_definst.GSL.IsSaleOperation(SO.OperationType)) Then

                ' For a type still counted as cancel, the label is formatted from the negated
                ' stored amount, so a stored -25 shows as 25.
                If (GSaleGSLGlobal_definst.GSL.IsCancelOperation(SO.OperationType)) Then

                    SO.Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(-SO.Amount.Value)

                Else

                    SO.Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(SO.Amount.Value)
                    ' Non-cancel sales get NumFirstTicket reset to 0.
                    SO.NumFirstTicket = 0

                End If

            ElseIf (GSaleGSLGlobal_definst.GSL.IsPaymentOperation(SO.OperationType)) Then

                SO.Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(SO.Amount.Value)

            End If

        End If

        CleanObject = Ret

    End Function

    ''' <summary>
    ''' Reports an error and returns False, as does Update; only inserts are supported.
    ''' </summary>
    Public Function Delete(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Delete

        GGlobal.GGIMPI.Error.InitWithString("Non implémenté", EErrorLevel.EELError, "GWTSOperation", "GWTInterface_Delete", "", "", 0, "")
        Delete = False

    End Function

    Public Function Update(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Update

        GGlobal.GGIMPI.Error.InitWithString("Non implémenté", EErrorLevel.EELError, "GWTSOperation", "GWTInterface_Update", "", "", 0, "")
        Update = False

    End Function

    ''' <summary>
    ''' Sets defaults for a new record and gives it the next internal reference. It also resets the
    ''' per-record SD refs and tax-rate flag, so it must run before InitField and CleanObject for
    ''' that record.
    ''' </summary>
    Public Sub InitObject(ByRef O As Object) Implements GWTInterface.InitObject

        Dim SO As GSale.GSOperation = O

        SO.OperationType = EOperation.EOPFirstEntry
        SO.Label.Value = ""
        SO.CompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
        SO.InternalRef = curInternalRef
        SO.TransactionCode = curTransactionCode
        SO.CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
        SO.TicketCompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
        SO.ContractCustomerCode.Value = ""
        SO.PaymentTypeCode.Value = ""
        SO.PriceGroupCode.Value = ""
        SO.TicketCode.Value = ""
        SO.TicketMinUnit = 0
        SO.LinkQuantity = 1
        SO.Quantity = 0
        SO.Usage = 0
        DTLSDRefLeft = -1
        DTLSDRefRight = -1
        ' For example, with curInternalRef at 42 this record gets 42 and the next one 43.
        curInternalRef = CDbl((curInternalRef + 1))
        IsTaxRateKnown = False

    End Sub

    ''' <summary>
    ''' Checks run in sequence and stop at the first failure, since each is guarded by the previous
    ''' result. Season status is checked for every record, then sale or payment rules by operation
    ''' type; any other type passes after the season check.
    ''' </summary>
    Public Function IsObjectValid(ByRef O As Object) As Boolean Implements GWTInterface.IsObjectValid

        Dim SO As GSale.GSOperation = O

        IsObjectValid = True
        If (IsObjectValid) Then

            IsObjectValid = GGlobal.Validator.IsSeasonStatusValid()

        End If
        If (GSaleGSLGlobal_definst.GSL.IsSaleOperation(SO.OperationType)) Then

            If (IsObjectValid) Then
                IsObjectValid = GGlobal.Validator.IsPriceGroupValid(SO.PriceGroupCode.Value)
            End If

            If (IsObjectValid) Then
                IsObjectValid = GGlobal.Validator.IsTicketCodeValid(SO.TicketCode.Value, (SO.TicketMinUnit))
            End If

            If (IsObjectValid) Then
                ' A usage of 0 from InitObject fails here unless a column or ticket lookup set it.
                IsObjectValid = GGlobal.Validator.IsFieldValid(SO.Usage > 0, GValidator.EErrValidity.EEVInvalidUsage, "Usage=" & SO.Usage)
            End If

            If (IsObjectValid) Then
                IsObjectValid = GGlobal.Validator.IsFieldValid(SO.Quantity <> 0, GValidator.EErrValidity.EEVInvalidQuantity, "Quantity=" & SO.Quantity)
            End If

        ElseIf (GSaleGSLGlobal_definst.GSL.IsPaymentOperation(SO.OperationType)) Then

            If (IsObjectValid) Then
                IsObjectValid = GGlobal.Validator.IsPaymentTypeValid(SO.PaymentTypeCode.Value)
            End If

            ' A contract customer is required only when the payment type is the configured term
            ' payment code.
            If (IsObjectValid And SO.PaymentTypeCode.Value = GDataGDGlobal_definst.GD.GDConfig.TermPayment_Code.Value) Then

                IsObjectValid = GGlobal.Validator.IsContractCustomerValid(SO.ContractCustomerCode.Value)

            End If

        End If

    End Function

    ''' <summary>
    ''' Fills one field of the record from the column given by RefInfo_Code and returns False when
    ''' conversion or lookup fails. Codes not listed, and the listed codes with an empty case, leave
    ''' the record unchanged and return True.
    ''' </summary>
    Public Function InitField(ByRef CurField As GColImp, ByRef O As Object) As Boolean Implements GWTInterface.InitField

        Dim ClientCode As GBasic.GBString
        Dim SO As GSale.GSOperation
        Dim ShortVal As Short
        Dim DTLSDRef As Integer
        Dim OperationType As GSale.GDeclaration.EOperation
        Dim ClientFound As Boolean

        ClientCode = New GBasic.GBString
        SO = O
        InitField = True
        Select Case CurField.RefInfo_Code
            Case GDeclaration.ERefInfoCode.ERI_CLI_CodeFromCardNumber

                ClientCode.Value = ""
                ' The card number is resolved to a client code. When no client is found,
                ' ClientCompanyCode is cleared but InitField still returns True.
                ClientFound = GGCLientGGCGlobal_definst.GGC.FindClientFromSerialNumber(GGIMPI.Cashier.CompanyCode, CurField.Value, ClientCode, True)
                SO.ClientCode.Value = ClientCode.Value
                SO.ClientCompanyCode.Value = CStr(IIf(ClientFound, GGIMPI.Cashier.CompanyCode.Value, ""))

            Case GDeclaration.ERefInfoCode.ERI_SO_Label
                InitField = GWGlobal.SetFieldText(CurField, SO.Label, True)

            Case GDeclaration.ERefInfoCode.ERI_DTL_LeftRef
                ' The value is read into a local and stored only on success, so a failed read
                ' leaves the ref at -1.
                InitField = GWGlobal.SetFieldNum(CurField, DTLSDRef)
                If (InitField) Then

                    DTLSDRefLeft = DTLSDRef

                End If

            Case GDeclaration.ERefInfoCode.ERI_DTL_RightRef
                InitField = GWGlobal.SetFieldNum(CurField, DTLSDRef)
                If (InitField) Then

                    DTLSDRefRight = DTLSDRef

                End If

            Case GDeclaration.ERefInfoCode.ERI_SO_ExternalRef
                InitField = GWGlobal.SetFieldText(CurField, SO.ExternalRef, True)

            Case GDeclaration.ERefInfoCode.ERI_CC_Code
                InitField = GWGlobal.SetFieldText(CurField, SO.ContractCustomerCode, True)

            Case GDeclaration.ERefInfoCode.ERI_CLI_Code
                InitField = GWGlobal.SetFieldText(CurField, SO.ClientCode, True)
                ' The client company is set to the cashier's company even if the code failed to
                ' read.
                SO.ClientCompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value


            Case GDeclaration.ERefInfoCode.ERI_SO_Quantity
                InitField = GWGlobal.SetFieldNum(CurField, ShortVal)
                If (InitField) Then

                    SO.Quantity = ShortVal

                End If

            Case GDeclaration.ERefInfoCode.ERI_SO_Amount
                InitField = GWGlobal.SetFieldNum(CurField, SO.Amount)

            Case GDeclaration.ERefInfoCode.ERI_SO_TaxRate
                InitField = GWGlobal.SetFieldNum(CurField, SO.TaxRate)
                ' A successfully read rate stops CleanObject from looking one up.
                IsTaxRateKnown = InitField

            Case GDeclaration.ERefInfoCode.ERI_SO_Difference
                InitField = GWGlobal.SetFieldNum(CurField, SO.Difference)

            Case GDeclaration.ERefInfoCode.ERI_SO_CurrencyCode
                InitField = GWGlobal.SetFieldText(CurField, SO.CurrencyCode, True)

            Case GDeclaration.ERefInfoCode.ERI_SO_PriceGroupCode
                InitField = GWGlobal.SetFieldText(CurField, SO.PriceGroupCode, True)

            Case GDeclaration.ERefInfoCode.ERI_SO_Voucher
                InitField = GWGlobal.SetFieldText(CurField, SO.Voucher, True)

            Case GDeclaration.ERefInfoCode.ERI_Ticket_ShortCode
                InitField = GWGlobal.SetFieldText(CurField, SO.TicketCode, True)

            Case GDeclaration.ERefInfoCode.ERI_Ticket_Usage
                InitField = GWGlobal.SetFieldNum(CurField, ShortVal)
                If (InitField) Then

                    SO.Usage = ShortVal

                End If

            Case GDeclaration.ERefInfoCode.ERI_Ticket_MinUnit
                InitField = GWGlobal.SetFieldNum(CurField, ShortVal)
                If (InitField) Then

                    SO.TicketMinUnit = ShortVal

                End If

            Case GDeclaration.ERefInfoCode.ERI_Ticket_StartValidityDate
                InitField = GWGlobal.SetFieldDate(CurField, SO.StartValidityDate)

            Case GDeclaration.ERefInfoCode.ERI_Ticket_EndValidityDate
                InitField = GWGlobal.SetFieldDate(CurField, SO.EndValidityDate)

            Case GDeclaration.ERefInfoCode.ERI_Order_Code
                InitField = GWGlobal.SetFieldText(CurField, SO.OrderCode, True)
                SO.OrderCompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value

            Case GDeclaration.ERefInfoCode.ERI_SO_OperationDate
                InitField = GWGlobal.SetFieldDate(CurField, SO.OperationDate)

            Case GDeclaration.ERefInfoCode.ERI_SO_OperationType
                InitField = GWGlobal.SetFieldNum(CurField, OperationType)
                If (InitField) Then

                    SO.OperationType = OperationType

                End If

            Case GDeclaration.ERefInfoCode.ERI_SO_PaymentTypeCode
                InitField = GWGlobal.SetFieldText(CurField, SO.PaymentTypeCode, True)

            Case GDeclaration.ERefInfoCode.ERI_SO_Deposit
                InitField = GWGlobal.SetFieldBoolean(CurField, SO.Deposit)

            Case GDeclaration.ERefInfoCode.ERI_Ticket_FullCode
                ' The full ticket code yields both the code and its min unit.
                InitField = GWGlobal.SetFieldTicket(CurField, SO.TicketCode, ShortVal)
                If (InitField) Then

                    SO.TicketMinUnit = ShortVal

                End If

            Case GDeclaration.ERefInfoCode.ERI_Ticket_UsageCode
                ' Here the column yields the code and usage. The ticket is then looked up in the
                ' record's ticket company to fill Ticket and the min unit.
                InitField = GWGlobal.SetFieldTicket(CurField, SO.TicketCode, ShortVal)
                If (InitField) Then

                    SO.Usage = ShortVal

                End If

                If (InitField) Then InitField = GDataGDGlobal_definst.GD.FindTicketWithoutKey(SO.TicketCompanyCode, SO.TicketCode, SO.Usage, Ticket)
                If (InitField) Then

                    SO.TicketMinUnit = Ticket.MinUnit

                End If

            ' The codes below are accepted but not stored on the operation.
            Case GDeclaration.ERefInfoCode.ERI_SCS_CashDeskModelCode

            Case GDeclaration.ERefInfoCode.ERI_SCS_UserCode

            Case GDeclaration.ERefInfoCode.ERI_SMI_Code

            Case GDeclaration.ERefInfoCode.ERI_SMI_Info

            Case GDeclaration.ERefInfoCode.ERI_SMI_Store

            Case GDeclaration.ERefInfoCode.ERI_Order_Comment

            Case GDeclaration.ERefInfoCode.ERI_Order_ExternalRef

            Case GDeclaration.ERefInfoCode.ERI_Order_OrderDate

            Case GDeclaration.ERefInfoCode.ERI_Order_SendToHome

            Case GDeclaration.ERefInfoCode.ERI_Order_Address1

            Case GDeclaration.ERefInfoCode.ERI_Order_Address2

            Case GDeclaration.ERefInfoCode.ERI_Order_Address3

            Case GDeclaration.ERefInfoCode.ERI_Order_PostCode

            Case GDeclaration.ERefInfoCode.ERI_Order_Town

            Case GDeclaration.ERefInfoCode.ERI_Order_CountryListCode

            Case GDeclaration.ERefInfoCode.ERI_Order_ExpectedSaleDate

            Case GDeclaration.ERefInfoCode.ERI_BH_CardSystemCode

            Case GDeclaration.ERefInfoCode.ERI_BH_CardType

            Case GDeclaration.ERefInfoCode.ERI_BH_ContractCode

            Case GDeclaration.ERefInfoCode.ERI_Order_OrderSource

            Case GDeclaration.ERefInfoCode.ERI_Order_Status

        End Select

    End Function

End Class

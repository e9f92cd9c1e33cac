' Checks the codes of an imported record against reference lists read from the database, and
' reports each failure through a shared error object. Each Is...Valid method loads its own list on
' first use through MakeList, using a query and component supplied by GGlobal.MRefInfo, and keeps
' the list in a field for later calls. It then checks that the code is not empty and that it is in
' the list, stopping at the first check that fails. IsFieldValid turns a failed check into an
' error message built from two labels that GetErrValidityLabel looks up.
Imports GBasic

Friend Class GValidator
#Region "Enums"
    ''' <summary>
    ''' GetErrValidityLabel uses each member's numeric value as a message id, so inserting or
    ''' reordering members changes which label is shown. EEVMessage, value 0, supplies the common
    ''' prefix of every message.
    ''' </summary>
    Public Enum EErrValidity
        EEVMessage
        EEVInvalidMinUnit
        EEVMissingPaymentTypeCode
        EEVMissingTicketCode
        EEVMissingPriceGroupCode
        EEVMissingContractCustomerCode
        EEVInvalidUsage
        EEVMissingUserCode
        EEVMissingCashDeskModelCode
        EEVInvalidQuantity
        EEVMissingAmount
        EEVInvalidPaymentTypeCode
        EEVInvalidContractCustomerCode
        EEVInvalidTicketCode
        EEVInvalidPriceGroup
        EEVInvalidUserCode
        EEVInvalidCashDeskModelCode
        EEVInvalidClientCode
        EEVInvalidOrdertCode
        EEVMissingTaxRate
        EEVMissingContractType
        EEVInvalidPaymentOrdertCode
        EEVMissingCurrencyCode
        EEVInvalidCurrencyCode
        EEVMissingEndDate
        EEVSeasonIsClosed
    End Enum
#End Region
#Region "Member variables"

    ''' <summary>
    ''' Each list stays Nothing until its Is...Valid method loads it. A failed load leaves it
    ''' Nothing, so the next call queries again.
    ''' </summary>
    Private PaymentTypeCodeList As GCollectionGBString
    Private ContractCustomerCodeList As GCollectionGBString
    Private TicketCodeList As GCollectionGBString
    Private PriceGroupCodeList As GCollectionGBString
    Private UserCodeList As GCollectionGBString
    Private CashDeskModelCodeList As GCollectionGBString

    Private CurrencyCodeList As GCollectionGBString


#End Region
#Region "Validations"

    ''' <summary>
    ''' The season is checked only when the configuration's French fiscal rule is set; otherwise
    ''' True is returned without a check.
    ''' </summary>
    Public Function IsSeasonStatusValid()

        If GDataGDGlobal_definst.GD.GDConfig.FrenchFiscalRule Then
            ' A closed season is reported through the shared validator instance rather than
            ' through this one.
            Return GGlobal.Validator.IsFieldValid(GBasicGBGlobal_definst.GB.IsSeasonCurrent, EErrValidity.EEVSeasonIsClosed)
        End If

        Return True
    End Function


    ''' <summary>
    ''' Returns Validity unchanged. When Validity is False, it also sets the shared GGIMPI error at
    ''' error level, with text of the form "generic label [specific label]" and Info naming the
    ''' offending value.
    ''' </summary>
    Public Function IsFieldValid(ByRef Validity As Boolean, ByRef ErrValidity As EErrValidity, Optional ByRef Info As String = "") As Boolean
        If Not Validity Then
            GGlobal.GGIMPI.Error.InitWithString(GetErrValidityLabel(EErrValidity.EEVMessage) & " [" & GetErrValidityLabel(ErrValidity) & "]",
                                                GBasic.GDeclaration.EErrorLevel.EELError, "GValidator", "IsFieldValid", Info)
        End If
        IsFieldValid = Validity
    End Function

    Public Function IsCashDeskModelValid(ByRef CashDeskModelCode As String) As Boolean
        Dim Req As String
        Dim Component As Object
        Dim Done As Boolean

        Component = Nothing
        Done = True

        ' The list is queried only once per validator. If MakeList fails, Done becomes False and
        ' the method returns False without a validity message of its own.
        If CashDeskModelCodeList Is Nothing Then
            Req = GGlobal.MRefInfo.GetListQuery(GDeclaration.ERefInfoCode.ERI_SCS_CashDeskModelCode, Component)
            Done = MakeList(Req, Component, CashDeskModelCodeList)
        End If

        ' The empty check runs before the lookup, so a blank code gets the "missing" label rather
        ' than the "invalid" one.
        If Done Then Done = IsFieldValid(CashDeskModelCode <> "", EErrValidity.EEVMissingCashDeskModelCode, CashDeskModelCode)
        ' This line is reached only after a successful load, so CashDeskModelCodeList is not
        ' Nothing here.
        If Done Then Done = IsFieldValid(CashDeskModelCodeList.ExistItem(CashDeskModelCode), EErrValidity.EEVInvalidCashDeskModelCode, CashDeskModelCode)
        IsCashDeskModelValid = Done
    End Function

    Public Function IsUserValid(ByRef UserCode As String) As Boolean
        Dim Req As String
        Dim Component As Object
        Dim Done As Boolean

        Component = Nothing
        Done = True

        If UserCodeList Is Nothing Then
            Req = GGlobal.MRefInfo.GetListQuery(GDeclaration.ERefInfoCode.ERI_SCS_UserCode, Component)
            Done = MakeList(Req, Component, UserCodeList)
        End If

        If Done Then Done = IsFieldValid(UserCode <> "", EErrValidity.EEVMissingUserCode, UserCode)
        If Done Then Done = IsFieldValid(UserCodeList.ExistItem(UserCode), EErrValidity.EEVInvalidUserCode, UserCode)
        IsUserValid = Done
    End Function

    Public Function IsCurrencyValid(ByRef CurrencyCode As String) As Boolean
        Dim Req As String
        Dim Component As Object
        Dim Done As Boolean

        Component = Nothing
        Done = True

        ' Currency, price group, payment type and contract customer codes follow the same
        ' load-once, empty-then-lookup order as cash desk models.
        If CurrencyCodeList Is Nothing Then
            Req = GGlobal.MRefInfo.GetListQuery(GDeclaration.ERefInfoCode.ERI_SO_CurrencyCode, Component)
            Done = MakeList(Req, Component, CurrencyCodeList)
        End If

        If Done Then Done = IsFieldValid(CurrencyCode <> "", EErrValidity.EEVMissingCurrencyCode, CurrencyCode)
        If Done Then Done = IsFieldValid(CurrencyCodeList.ExistItem(CurrencyCode), EErrValidity.EEVInvalidCurrencyCode, CurrencyCode)
        IsCurrencyValid = Done
    End Function

    Public Function IsPriceGroupValid(ByRef PriceGroupCode As String) As Boolean
        Dim Req As String
        Dim Component As Object
        Dim Done As Boolean

        Component = Nothing
        Done = True

        If PriceGroupCodeList Is Nothing Then
            Req = GGlobal.MRefInfo.GetListQuery(GDeclaration.ERefInfoCode.ERI_SO_PriceGroupCode, Component)
            Done = MakeList(Req, Component, PriceGroupCodeList)
        End If

        If Done Then Done = IsFieldValid(PriceGroupCode <> "", EErrValidity.EEVMissingPriceGroupCode, PriceGroupCode)
        If Done Then Done = IsFieldValid(PriceGroupCodeList.ExistItem(PriceGroupCode), EErrValidity.EEVInvalidPriceGroup, PriceGroupCode)
        IsPriceGroupValid = Done
    End Function

    Public Function IsPaymentTypeValid(ByRef PaymentTypeCode As String) As Boolean
        Dim Req As String
        Dim Component As Object
        Dim Done As Boolean

        Component = Nothing
        Done = True

        If PaymentTypeCodeList Is Nothing Then
            Req = GGlobal.MRefInfo.GetListQuery(GDeclaration.ERefInfoCode.ERI_SO_PaymentTypeCode, Component)
            Done = MakeList(Req, Component, PaymentTypeCodeList)
        End If

        If Done Then Done = IsFieldValid(PaymentTypeCode <> "", EErrValidity.EEVMissingPaymentTypeCode, PaymentTypeCode)
        If Done Then Done = IsFieldValid(PaymentTypeCodeList.ExistItem(PaymentTypeCode), EErrValidity.EEVInvalidPaymentTypeCode, PaymentTypeCode)
        IsPaymentTypeValid = Done
    End Function

    Public Function IsContractCustomerValid(ByRef ContractCustomerCode As String) As Boolean
        Dim Req As String
        Dim Component As Object
        Dim Done As Boolean

        Component = Nothing
        Done = True


        If ContractCustomerCodeList Is Nothing Then
            Req = GGlobal.MRefInfo.GetListQuery(GDeclaration.ERefInfoCode.ERI_CC_Code, Component)
            Done = MakeList(Req, Component, ContractCustomerCodeList)
        End If

        If Done Then Done = IsFieldValid(ContractCustomerCode <> "", EErrValidity.EEVMissingContractCustomerCode, ContractCustomerCode)
        If Done Then Done = IsFieldValid(ContractCustomerCodeList.ExistItem(ContractCustomerCode), EErrValidity.EEVInvalidContractCustomerCode, ContractCustomerCode)
        IsContractCustomerValid = Done
    End Function

    Public Function IsTicketCodeValid(ByRef TicketCode As String, ByRef MinUnit As Short) As Boolean
        Dim Req As String
        Dim Component As Object
        Dim Done As Boolean

        Component = Nothing
        Done = True

        If TicketCodeList Is Nothing Then
            Req = GGlobal.MRefInfo.GetListQuery(GDeclaration.ERefInfoCode.ERI_Ticket_FullCode, Component)
            Done = MakeList(Req, Component, TicketCodeList)
        End If

        ' MinUnit must be positive before the ticket code itself is checked.
        If Done Then Done = IsFieldValid(MinUnit > 0, EErrValidity.EEVInvalidMinUnit, CStr(MinUnit))
        ' No Info is passed, so this error carries an empty Info string.
        If Done Then Done = IsFieldValid(TicketCode <> "", EErrValidity.EEVMissingTicketCode)
        ' The lookup key is TicketCode followed by MinUnit as text. For example, TicketCode "ABC"
        ' with MinUnit 2 is looked up as "ABC2".
        If Done Then Done = IsFieldValid(TicketCodeList.ExistItem(TicketCode & MinUnit), EErrValidity.EEVInvalidTicketCode, TicketCode & MinUnit)
        IsTicketCodeValid = Done
    End Function

#End Region
#Region "Tools"
    ''' <summary>
    ''' Replaces List with a new collection, runs req on the late-bound component, and adds each
    ''' row's SCode column keyed by the code's value. If the query fails, List becomes Nothing and
    ''' False is returned.
    ''' </summary>
    Private Function MakeList(ByRef req As String, ByRef component As Object, ByRef List As GCollectionGBString) As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim Code As GBString

        List = New GCollectionGBString
        MakeList = component.ExecuteQueryWithResultNoNbr(req, rs)
        ' The result set is read only when the query reports success.
        If MakeList Then
            While Not rs.EOF
                Code = New GBString
                Code.SQLToVB(rs.rdoColumns("SCode").Value)
                List.Add(Code, Code.Value)
                rs.MoveNext()
            End While
        Else
            List = Nothing
        End If
    End Function

    Private Function GetErrValidityLabel(ByRef ErrValidity As EErrValidity) As String
        ' Looks up the label in the validity-error message domain by the member's numeric value;
        ' for example, EEVMissingUserCode gives id 7.
        GetErrValidityLabel = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDErrValidity, CShort(ErrValidity))
    End Function

#End Region
End Class

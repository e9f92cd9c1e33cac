' Adapts the GData contract-customer record to GWTInterface. New records are created blank and
' preset with defaults, single fields are filled from import columns chosen by RefInfo_Code, and
' records are then cleaned, validated, found, added, updated or deleted. Every record arrives as
' Object and is cast to GContractCustomer, so an object of another type raises an
' InvalidCastException at the cast. Lookups, transactions and the base type all go through the
' shared GDataGDGlobal_definst.GD instance, and company codes come from GGimpi.Cashier, which ties
' records to the cashier's company. CleanObject and IsObjectValid together keep the contract code
' consistent with the contract type.
Imports GBasic
Imports GData
Imports GGCLient
Friend Class GWTContractCustomer
    Implements GWTInterface

    Public Function GetBaseId() As String Implements GWTInterface.GetBaseId
        ' Names the GData base; GetBaseType reads the driver type from the same shared GD
        ' instance, so the two stay in step.
        Return "GData"
    End Function

    Public Function GetBaseType() As GBasic.GDeclaration.EDBDriverType Implements GWTInterface.GetBaseType
        Return GDataGDGlobal_definst.GD.BaseType
    End Function

    ''' <summary>
    ''' Looks up by company code plus customer code. ContractCustomer is both the key source and the lookup
    ''' target. On a miss, only the error info is set and False goes back to the caller.
    ''' </summary>
    Public Function FindObject(ByRef O As Object) As Boolean Implements GWTInterface.FindObject
        'executed for match/update data
        Dim ContractCustomer As GData.GContractCustomer

        ContractCustomer = O
        FindObject = GDataGDGlobal_definst.GD.FindContractCustomer(ContractCustomer.CompanyCode, ContractCustomer.Code, ContractCustomer)
        If Not FindObject Then
            ' The message carries only the customer code. The company half of the key is not
            ' imported and comes from InitObject.
            GGimpi.Error.Info = "Code=" & ContractCustomer.Code.Value
        End If
    End Function

    ''' <summary>
    ''' Contract customers have no permission gate: every data operation and the type as a whole are
    ''' allowed.
    ''' </summary>
    Public Function IsDataOperationAllowed(ByRef DataOperation As GDeclaration.EDataOperation) As Boolean Implements GWTInterface.IsDataOperationAllowed
        Return True
    End Function

    Public Function IsAllowed() As Boolean Implements GWTInterface.IsAllowed
        Return True
    End Function

    Public Function CleanObject(ByRef O As Object) As Boolean Implements GWTInterface.CleanObject
        Dim ContractCustomer As GData.GContractCustomer
        ContractCustomer = O
        ' A contract code means nothing without a contract type, so a leftover code is blanked
        ' when the type is ECUT_None. For example, type ECUT_None with code "C1" ends with code
        ' "", while any other type leaves the code untouched. The method returns True in every
        ' case.
        If ContractCustomer.ContractType = GData.GDeclaration.EContractCUType.ECUT_None And ContractCustomer.Contract_Code.Value <> "" Then
            ContractCustomer.Contract_Code.Value = ""
        End If
        Return True
    End Function

    Public Function IsObjectValid(ByRef O As Object) As Boolean Implements GWTInterface.IsObjectValid


        Dim ContractCustomer As GData.GContractCustomer

        ContractCustomer = O

        IsObjectValid = True
        ' Only a filled contract code is checked. An empty code is valid; otherwise
        ' Validator.IsFieldValid decides from whether a contract type is set, and reports
        ' EEVMissingContractType when it is not. If CleanObject has already run, a code paired
        ' with ECUT_None has been blanked, so this check passes for it.
        If ContractCustomer.Contract_Code.Value <> "" Then
            IsObjectValid = Validator.IsFieldValid(ContractCustomer.ContractType <> GData.GDeclaration.EContractCUType.ECUT_None, GValidator.EErrValidity.EEVMissingContractType, "")
        End If

    End Function

    ''' <summary>
    ''' No per-run work for this type.
    ''' </summary>
    Public Function EndRun() As Boolean Implements GWTInterface.EndRun

        Return True

    End Function


    Public Function BeginTransaction() As Boolean Implements GWTInterface.BeginTransaction

        ' Transaction control is delegated to the shared GD instance; EndTransaction passes the
        ' caller's commit flag straight through.
        Return GDataGDGlobal_definst.GD.BeginTransaction

    End Function


    Public Function EndTransaction(ByRef commit As Boolean) As Boolean Implements GWTInterface.EndTransaction

        Return GDataGDGlobal_definst.GD.EndTransaction(commit)

    End Function

    ''' <summary>
    ''' BeginExtract and EndExtract do nothing for contract customers and always succeed.
    ''' </summary>
    Public Function EndExtract() As Boolean Implements GWTInterface.EndExtract


        Return True

    End Function

    Public Function BeginExtract(ByRef Import As GImport) As Boolean Implements GWTInterface.BeginExtract

        Return True

    End Function

    Public Function GetNewObject() As Object Implements GWTInterface.GetNewObject

        ' The new record carries no company code or defaults. InitObject supplies them, and
        ' InitField sets only mapped columns and never the company code itself.
        Return New GData.GContractCustomer

    End Function

    Public Function AddNew(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.AddNew
        ' Add, delete and update delegate straight to the record with the caller's commit flag. No
        ' duplicate check is made here, so the result is whatever the record's own method reports.
        Return CType(O, GData.GContractCustomer).AddNew(GCommit)
    End Function

    Public Function Delete(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Delete
        Return CType(O, GData.GContractCustomer).Delete(GCommit)
    End Function

    Public Function Update(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Update

        Return CType(O, GData.GContractCustomer).Update(GCommit)

    End Function

    Public Sub InitObject(ByRef O As Object) Implements GWTInterface.InitObject

        Dim ContractCustomer As GData.GContractCustomer
        ContractCustomer = O
        ' The company code is taken from the cashier so that the company-plus-code key used by
        ' FindObject is complete, since no import column maps it.
        ContractCustomer.CompanyCode.Value = GGimpi.Cashier.CompanyCode.Value
        ContractCustomer.ContactJob.Value = String.Empty
        ContractCustomer.ExternalRef.Value = String.Empty
        ContractCustomer.ActivityCode.Value = String.Empty
        ContractCustomer.LegalStatus.Value = String.Empty

        ' Each linked reference is held as a code plus a company code (and sometimes a type).
        ' Calendar, billing period, default payment, group, payment group and dunning date are
        ' each blanked as a set, so no half-filled link remains.
        ContractCustomer.ActCalendar_Code.Value = String.Empty
        ContractCustomer.ActCalendar_CompanyCode.Value = String.Empty
        ContractCustomer.ActCalendar_Type.Value = 0


        ContractCustomer.BillingPeriod.Value = String.Empty
        ContractCustomer.BillingPeriod_CompanyCode.Value = String.Empty

        ContractCustomer.DefaultPayment.Value = String.Empty
        ContractCustomer.DefaultPayment_CompanyCode.Value = String.Empty

        ' Cash desk payment defaults on; voucher numbering, order entry and group invoicing
        ' default off.
        ContractCustomer.CashDeskPayment.Value = True

        ContractCustomer.NumberOfVoucher.Value = False
        ContractCustomer.OrderEntry.Value = False
        ContractCustomer.InvoicingWithGroup.Value = False

        ContractCustomer.Group_CompanyCode.Value = String.Empty
        ContractCustomer.Group_Code.Value = String.Empty
        ContractCustomer.Group_Type.Value = String.Empty

        ContractCustomer.PaymentGroup_Code.Value = String.Empty
        ContractCustomer.PaymentGroup_CompanyCode.Value = String.Empty
        ContractCustomer.PaymentGroup_Type.Value = String.Empty

        ' Delivery notes start disabled, with neither a small nor a big note and zero copies.
        ContractCustomer.DeliveryNoteValid.Value = False
        ContractCustomer.SmallDeliveryNote = GData.GDeclaration.EDeliveryNoteProperties.EDNP_NoneDelivery
        ContractCustomer.BigDeliveryNote = GData.GDeclaration.EDeliveryNoteProperties.EDNP_NoneDelivery
        ContractCustomer.DeliveryNoteCopyQuantity = 0
        ContractCustomer.ExternalRef.Value = String.Empty
        ContractCustomer.SortOrder = 0
        ContractCustomer.Valid.Value = True
        ' Both dates are stamped from the local clock at initialization, so a new record starts
        ' with insert and update dates taken at the same moment.
        ContractCustomer.InsertDate.Value = Now
        ContractCustomer.UpdateDate.Value = Now
        ' ECUT_None with an empty code satisfies both CleanObject and IsObjectValid until a
        ' contract column is imported.
        ContractCustomer.ContractType = GData.GDeclaration.EContractCUType.ECUT_None
        ContractCustomer.Contract_Code.Value = ""
        ContractCustomer.DunningDate_Code.Value = String.Empty
        ContractCustomer.DunningDate_CompanyCode.Value = String.Empty

    End Sub

    Public Function InitField(ByRef CurField As GColImp, ByRef O As Object) As Boolean Implements GWTInterface.InitField
        Dim ContractCustomer As GData.GContractCustomer
        Dim IntTmp As Integer
        ContractCustomer = O

        ' Starts True, so a column whose RefInfo_Code matches no case is accepted and left unused.
        InitField = True

        Select Case CurField.RefInfo_Code
            Case GDeclaration.ERefInfoCode.ERI_CC_Code
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.Code, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_Name
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.Name, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_CustomerType
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.CustomerType, True)
                ' Mapping a lookup code also stamps its company code from the cashier, so the
                ' reference points into the same company. The stamp is written even when
                ' SetFieldText fails.
                ContractCustomer.CustomerType_CompanyCode.Value = GGimpi.Cashier.CompanyCode.Value
            Case GDeclaration.ERefInfoCode.ERI_CC_Address1
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.Address1, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_Address2
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.Address2, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_Address3
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.Address3, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_PostCode
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.PostCode, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_Country
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.Country, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_Town
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.Town, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_TelephonNumber
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.TelephonNumber, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_FaxNumber
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.FaxNumber, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_Mail
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.Mail, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_Comment
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.Comment, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_Contract_Code
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.Contract_Code, True)
                ContractCustomer.Contract_CompanyCode.Value = GGimpi.Cashier.CompanyCode.Value
            Case GDeclaration.ERefInfoCode.ERI_CC_Contract_Type
                ' The contract type arrives as a number. It is read into IntTmp and copied to
                ' ContractType only on success, so a failed read keeps the type InitObject set,
                ' ECUT_None.
                InitField = GWGlobal.SetFieldNum(CurField, IntTmp)
                If InitField Then ContractCustomer.ContractType = IntTmp
            Case GDeclaration.ERefInfoCode.ERI_CC_Nationality
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.Nationality, True)
                ContractCustomer.Nationality_CompanyCode.Value = GGimpi.Cashier.CompanyCode.Value
            Case GDeclaration.ERefInfoCode.ERI_CC_DateOfPayment
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.DateOfPayment, True)
                ContractCustomer.DateOfPayment_CompanyCode.Value = GGimpi.Cashier.CompanyCode.Value
            Case GDeclaration.ERefInfoCode.ERI_CC_DateOfPaymentType
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.DateOfPaymentType, True)
                ContractCustomer.DateOfPaymentType_CompanyCode.Value = GGimpi.Cashier.CompanyCode.Value
            Case GDeclaration.ERefInfoCode.ERI_CC_AccountCode
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.AccountCode, True)
                ContractCustomer.AccountCompanyCode.Value = GGimpi.Cashier.CompanyCode.Value
            Case GDeclaration.ERefInfoCode.ERI_CC_ContactName
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.ContactName, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_ContactSurname
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.ContactSurName, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_Valid
                ' Valid is a boolean column and uses SetFieldBoolean instead of a text setter.
                InitField = GWGlobal.SetFieldBoolean(CurField, ContractCustomer.Valid)
            Case GDeclaration.ERefInfoCode.ERI_CC_TaxId
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.TaxID, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_BAddress1
                ' The B-prefixed columns fill a second address and contact block parallel to the
                ' first. Unlike the lookup codes above, they get no company-code stamp.
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.BAddress1, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_BAddress2
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.BAddress2, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_BAddress3
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.BAddress3, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_BContactName
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.BContactName, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_Bcountry
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.BCountry, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_BFaxNumber
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.BFaxNumber, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_Bmail
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.BMail, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_BPostCode
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.BPostCode, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_BTelephonNumber
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.BTelephonNumber, True)
            Case GDeclaration.ERefInfoCode.ERI_CC_Btown
                InitField = GWGlobal.SetFieldText(CurField, ContractCustomer.BTown, True)
        End Select

    End Function

End Class

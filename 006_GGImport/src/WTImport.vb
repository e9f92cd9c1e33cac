' Imports three import workers that the import engine drives through GWTInterface: one links
' clients to families as members, one creates or removes orders, and one attaches extra-info
' records to an order item. For each row, GetNewObject creates an empty business object.
' InitObject stamps it with the cashier's company code. InitField copies or resolves one imported
' column at a time into it. AddNew, Delete or Update then persist it. Every other method takes
' that object as an untyped Object and casts it back to the type its own GetNewObject creates, so
' objects must not be passed between workers. Transaction calls go to the shared GGC client
' global, except in the extra-info worker, where they do nothing.
Imports GGCLient
Imports GData

''' <summary>
''' Imports family memberships, where each row ties one client to one family within the cashier's
''' company.
''' </summary>
Friend Class GWTMember
    Implements GWTInterface

    Function GetBaseId() As String Implements GWTInterface.GetBaseId
        GetBaseId = "GGClient"
    End Function

    Function GetBaseType() As GBasic.GDeclaration.EDBDriverType Implements GWTInterface.GetBaseType
        ' The driver type is read from the shared GGC global, so all three workers report the same
        ' database type as the client library.
        GetBaseType = GGCLientGGCGlobal_definst.GGC.BaseType
    End Function

    Function FindObject(ByRef O As Object) As Boolean Implements GWTInterface.FindObject
        Dim Member As GMember
        Member = O
        ' The lookup key is company, family and client code, and the Member itself is passed as
        ' the lookup target. On failure both codes go into the error info so the rejected row can
        ' be traced, for example "Family=F1,Client=C7".
        FindObject = GGCLientGGCGlobal_definst.GGC.FindMember(Member.CompanyCode, Member.Family_Code, Member.Client_Code, Member)
        If FindObject = False Then
            GGIMPI.Error.Info = "Family=" & Member.Family_Code.Value & ",Client=" & Member.Client_Code.Value
        End If
    End Function

    Function IsDataOperationAllowed(ByRef DataOperation As GDeclaration.EDataOperation) As Boolean Implements GWTInterface.IsDataOperationAllowed
        ' Members accept every data operation, whereas orders accept only insert and delete and
        ' extra info accepts only insert.
        Return True
    End Function

    Function IsAllowed() As Boolean Implements GWTInterface.IsAllowed
        ' The whole worker is gated on a company feature key; orders and extra info share a
        ' different key.
        IsAllowed = GGIMPI.company.Allow("SCRMFamilyManagement")
    End Function

    Function CleanObject(ByRef O As Object) As Boolean Implements GWTInterface.CleanObject
        CleanObject = True
    End Function

    Function IsObjectValid(ByRef O As Object) As Boolean Implements GWTInterface.IsObjectValid
        IsObjectValid = True
    End Function

    Function EndRun() As Boolean Implements GWTInterface.EndRun
        Return True
    End Function

    Function BeginTransaction() As Boolean Implements GWTInterface.BeginTransaction
        ' Transactions are delegated to the GGC global, so whatever AddNew/Delete/Update do
        ' between Begin and End commits or rolls back together.
        Return GGCLientGGCGlobal_definst.GGC.BeginTransaction()
    End Function

    Function EndTransaction(ByRef commit As Boolean) As Boolean Implements GWTInterface.EndTransaction
        Return GGCLientGGCGlobal_definst.GGC.EndTransaction(commit)
    End Function

    Function EndExtract() As Boolean Implements GWTInterface.EndExtract
        Return True
    End Function

    Function BeginExtract(ByRef Import As GImport) As Boolean Implements GWTInterface.BeginExtract
        Return True
    End Function

    Function GetNewObject() As Object Implements GWTInterface.GetNewObject
        GetNewObject = New GMember
    End Function

    Function AddNew(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.AddNew
        Dim Member As GMember

        Member = O
        AddNew = Member.AddNew(GCommit)
    End Function

    Function Delete(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Delete
        Dim Member As GMember

        Member = O
        Delete = Member.Delete(GCommit)
    End Function

    Function Update(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Update
        Dim Member As GMember

        Member = O
        ' Update passes Nothing as its second argument, unlike the one-argument AddNew and Delete.
        Update = Member.Update(GCommit, Nothing)
    End Function

    Sub InitObject(ByRef O As Object) Implements GWTInterface.InitObject
        Dim Member As GMember

        Member = O
        ' The company always comes from the cashier, never from the file, and InitField's
        ' reference lookups below search that same company.
        Member.CompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
    End Sub

    ''' <summary>
    ''' Maps one imported column onto the member according to its RefInfo_Code. Codes not listed
    ''' leave the result True, so unknown columns are accepted and ignored; False rejects the
    ''' column.
    ''' </summary>
    Function InitField(ByRef CurField As GColImp, ByRef O As Object) As Boolean Implements GWTInterface.InitField
        Dim tmpClient As New GClient
        Dim tmpFamily As New GFamily
        Dim Member As GMember

        Member = O
        InitField = True
        Select Case CurField.RefInfo_Code
            Case GDeclaration.ERefInfoCode.ERI_FMY_ExternalRef
                ' The family's external reference is resolved to its internal code within the
                ' cashier's company. If the file also carries an ERI_FMY_Code column, whichever of
                ' the two is processed last decides Family_Code.
                InitField = GGCLientGGCGlobal_definst.GGC.FindFamilyFromRef(GGIMPI.Cashier.CompanyCode, CurField.Value, tmpFamily)
                If InitField Then
                    Member.Family_Code.Value = tmpFamily.Code.Value
                End If
            Case GDeclaration.ERefInfoCode.ERI_CLI_ExternalRef
                ' The client is resolved the same way, and it competes with an ERI_CLI_Code column
                ' in the same manner.
                InitField = GGCLientGGCGlobal_definst.GGC.FindClientFromRef(GGIMPI.Cashier.CompanyCode, CurField.Value, tmpClient)
                If InitField Then
                    Member.Client_Code.Value = tmpClient.Code.Value
                End If
            Case GDeclaration.ERefInfoCode.ERI_MBR_FamilyChef
                InitField = SetFieldBoolean(CurField, Member.FamilyChef)
            Case GDeclaration.ERefInfoCode.ERI_MBR_LinkListCode
                InitField = SetFieldText(CurField, Member.FamilyLink_ListCode, True)
            Case GDeclaration.ERefInfoCode.ERI_CLI_Code
                InitField = SetFieldText(CurField, Member.Client_Code, True)
            Case GDeclaration.ERefInfoCode.ERI_FMY_Code
                InitField = SetFieldText(CurField, Member.Family_Code, True)
            ' These three family columns match a case with no body, so InitField stays True and
            ' their values are discarded rather than rejected.
            Case GDeclaration.ERefInfoCode.ERI_FMY_Label
            Case GDeclaration.ERefInfoCode.ERI_FMY_TypeListCode
            Case GDeclaration.ERefInfoCode.ERI_FMY_Mailing
        End Select
    End Function
End Class

''' <summary>
''' Imports orders, supporting only insertion with a duplicate check on external reference, and
''' deletion.
''' </summary>
Friend Class GWTOrder
    Implements GWTInterface

    Function GetBaseId() As String Implements GWTInterface.GetBaseId
        GetBaseId = "GGClient"
    End Function

    Function GetBaseType() As GBasic.GDeclaration.EDBDriverType Implements GWTInterface.GetBaseType
        GetBaseType = GGCLientGGCGlobal_definst.GGC.BaseType
    End Function

    Function FindObject(ByRef O As Object) As Boolean Implements GWTInterface.FindObject
        ' Looking up an existing order is unsupported: it records an error and always returns
        ' False.
        GGIMPI.Error.InitWithString("Non implémenté", , "GWTOrder", "GWTInterface_FindObject", "", "", 0, "")
        FindObject = False
    End Function

    Function IsDataOperationAllowed(ByRef DataOperation As GDeclaration.EDataOperation) As Boolean Implements GWTInterface.IsDataOperationAllowed
        ' Only insert and delete are accepted; update requests are refused here before Update is
        ' ever reached.
        Return DataOperation = GDeclaration.EDataOperation.EDOInsert Or DataOperation = GDeclaration.EDataOperation.EDODelete
    End Function

    Function IsAllowed() As Boolean Implements GWTInterface.IsAllowed
        IsAllowed = GGIMPI.company.Allow("SCRMOrderManagement")
    End Function

    Function CleanObject(ByRef O As Object) As Boolean Implements GWTInterface.CleanObject
        CleanObject = True
    End Function

    Function IsObjectValid(ByRef O As Object) As Boolean Implements GWTInterface.IsObjectValid
        Dim POrder As GOrder

        POrder = O
        IsObjectValid = True
        If IsObjectValid Then
            ' The order code must be numeric and exactly 14 characters. For example,
            ' "12345678901234" passes, while "1234" and "1234567890123A" fail and are reported
            ' with EEVInvalidOrdertCode and the offending value.
            IsObjectValid = Validator.IsFieldValid(IsNumeric(POrder.Code.Value) And Len(POrder.Code.Value) = 14, GValidator.EErrValidity.EEVInvalidOrdertCode, POrder.Code.Value)
        End If
        ' The cash desk model is optional: an empty value skips the check, and any other value
        ' must pass the validator.
        If IsObjectValid And POrder.SaleCashDeskModel.Value <> "" Then
            IsObjectValid = Validator.IsCashDeskModelValid(POrder.SaleCashDeskModel.Value)
        End If
    End Function
    Function EndRun() As Boolean Implements GWTInterface.EndRun
        Return True
    End Function

    Function BeginTransaction() As Boolean Implements GWTInterface.BeginTransaction
        Return GGCLientGGCGlobal_definst.GGC.BeginTransaction()
    End Function

    Function EndTransaction(ByRef commit As Boolean) As Boolean Implements GWTInterface.EndTransaction
        Return GGCLientGGCGlobal_definst.GGC.EndTransaction(commit)
    End Function

    Function EndExtract() As Boolean Implements GWTInterface.EndExtract
        Return True
    End Function

    Function BeginExtract(ByRef Import As GImport) As Boolean Implements GWTInterface.BeginExtract
        Return True
    End Function

    Function GetNewObject() As Object Implements GWTInterface.GetNewObject
        GetNewObject = New GOrder
    End Function

    ''' <summary>
    ''' A scratch order does the duplicate lookup so the imported POrder is not overwritten by the
    ''' search result.
    ''' </summary>
    Function AddNew(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.AddNew
        Dim tmpOrder As New GOrder
        Dim POrder As GOrder
        Dim Exist As Boolean

        POrder = O
        AddNew = False
        Exist = False
        ' A blank or all-space external reference skips the duplicate check, so such rows are
        ' always inserted.
        If Trim(POrder.ExternalRef.Value) <> "" Then
            Exist = tmpOrder.FindFromRef(GGCLient.GDeclaration.EOrderWorkTable.EOWTOrder, GGIMPI.Cashier.CompanyCode, POrder.ExternalRef)
            If Exist Then
                ' On a duplicate, the flag goes into the GB global's error info (not
                ' GGIMPI.Error), and AddNew stays False without inserting.
                GBasicGBGlobal_definst.GB.Error.Info = "ObjDuplicated"
            End If
        End If
        If Not Exist Then
            AddNew = POrder.AddNew(GCommit)
        End If
    End Function

    ''' <summary>
    ''' Exist and Delete both start True. A blank external reference therefore deletes using the
    ''' object as imported, with no lookup.
    ''' </summary>
    Function Delete(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Delete
        Dim POrder As GOrder
        Dim Exist As Boolean

        POrder = O
        Exist = True
        Delete = True
        If Trim(POrder.ExternalRef.Value) <> "" Then
            ' Here the lookup runs on POrder itself, not a scratch object. If no order matches,
            ' Delete is skipped and the function still returns True, so unknown references are
            ' passed over silently.
            Exist = POrder.FindFromRef(GGCLient.GDeclaration.EOrderWorkTable.EOWTOrder, GGIMPI.Cashier.CompanyCode, POrder.ExternalRef)
        End If
        If Exist Then
            Delete = POrder.Delete(GCommit)
        End If
    End Function

    Function Update(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Update
        ' Updating orders is unsupported: it records an error and returns False.
        GGIMPI.Error.InitWithString("Non implémenté", , "GWTOrder", "GWTInterface_Update", "", "", 0, "")
        Update = False
    End Function

    Sub InitObject(ByRef O As Object) Implements GWTInterface.InitObject
        Dim POrder As GOrder

        POrder = O
        POrder.CompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
        ' Every imported order goes to the EOWTOrder work table, and SendToHome defaults to False
        ' unless a column sets it.
        POrder.WorkTable = GGCLient.GDeclaration.EOrderWorkTable.EOWTOrder
        POrder.SendToHome.Value = False
    End Sub

    ''' <summary>
    ''' Maps one imported column onto the order. Unlisted codes leave InitField True and are
    ''' ignored.
    ''' </summary>
    Function InitField(ByRef CurField As GColImp, ByRef O As Object) As Boolean Implements GWTInterface.InitField
        Dim tmpClient As New GClient
        Dim POrder As GOrder

        POrder = O
        InitField = True
        Select Case CurField.RefInfo_Code
            Case GDeclaration.ERefInfoCode.ERI_Order_OrderDate
                InitField = SetFieldDate(CurField, POrder.OrderDate)
            Case GDeclaration.ERefInfoCode.ERI_Order_SendToHome
                InitField = SetFieldBoolean(CurField, POrder.SendToHome)
            Case GDeclaration.ERefInfoCode.ERI_Order_Address1
                InitField = SetFieldText(CurField, POrder.Address1, True)
            Case GDeclaration.ERefInfoCode.ERI_Order_Address2
                InitField = SetFieldText(CurField, POrder.Address2, True)
            Case GDeclaration.ERefInfoCode.ERI_Order_Address3
                InitField = SetFieldText(CurField, POrder.Address3, True)
            Case GDeclaration.ERefInfoCode.ERI_Order_PostCode
                InitField = SetFieldText(CurField, POrder.PostCode, True)
            Case GDeclaration.ERefInfoCode.ERI_Order_Town
                InitField = SetFieldText(CurField, POrder.Town, True)
            Case GDeclaration.ERefInfoCode.ERI_Order_CountryListCode
                InitField = SetFieldText(CurField, POrder.Country_ListCode, True)
            Case GDeclaration.ERefInfoCode.ERI_Order_ExpectedSaleDate
                InitField = SetFieldDate(CurField, POrder.ExpectedSaleDate)
            Case GDeclaration.ERefInfoCode.ERI_Order_Comment
                InitField = SetFieldText(CurField, POrder.Comment, True)
            Case GDeclaration.ERefInfoCode.ERI_Order_ExternalRef
                InitField = SetFieldText(CurField, POrder.ExternalRef, True)
            Case GDeclaration.ERefInfoCode.ERI_CLI_ExternalRef
                ' The client's external reference becomes its internal code. A later ERI_CLI_Code
                ' column would overwrite it, and vice versa.
                InitField = GGCLientGGCGlobal_definst.GGC.FindClientFromRef(GGIMPI.Cashier.CompanyCode, CurField.Value, tmpClient)
                If InitField Then
                    POrder.Client_Code.Value = tmpClient.Code.Value
                End If
            Case GDeclaration.ERefInfoCode.ERI_CLI_Code
                InitField = SetFieldText(CurField, POrder.Client_Code, True)
            Case GDeclaration.ERefInfoCode.ERI_Order_Code
                ' The order code is the only field here passed False as SetFieldText's third
                ' argument; every other text field passes True.
                InitField = SetFieldText(CurField, POrder.Code, False)
            Case GDeclaration.ERefInfoCode.ERI_Order_SaleCashDeskModel
                InitField = SetFieldText(CurField, POrder.SaleCashDeskModel, True)
            Case GDeclaration.ERefInfoCode.ERI_Order_OrderSource
                InitField = SetFieldText(CurField, POrder.OrderSource_ListCode, True)
            Case GDeclaration.ERefInfoCode.ERI_Order_Status
                InitField = SetFieldText(CurField, POrder.Status_ListCode, True)
        End Select
    End Function
End Class

''' <summary>
''' Imports extra-info lines for existing order items. It supports insert only, and each row is
''' written once per unit of the item's quantity.
''' </summary>
Friend Class GWTOrderMoreInfo
    Implements GWTInterface

    Function GetBaseId() As String Implements GWTInterface.GetBaseId
        GetBaseId = "GGClient"
    End Function

    Function GetBaseType() As GBasic.GDeclaration.EDBDriverType Implements GWTInterface.GetBaseType
        GetBaseType = GGCLientGGCGlobal_definst.GGC.BaseType
    End Function

    Function FindObject(ByRef O As Object) As Boolean Implements GWTInterface.FindObject
        GGIMPI.Error.InitWithString("Non implémenté", , "GWTOrderMoreInfo", "GWTInterface_FindObject", "", "", 0, "")
        FindObject = False
    End Function

    Function IsDataOperationAllowed(ByRef DataOperation As GDeclaration.EDataOperation) As Boolean Implements GWTInterface.IsDataOperationAllowed
        Return DataOperation = GDeclaration.EDataOperation.EDOInsert
    End Function

    Function IsAllowed() As Boolean Implements GWTInterface.IsAllowed
        IsAllowed = GGIMPI.company.Allow("SCRMOrderManagement")
    End Function

    Function CleanObject(ByRef O As Object) As Boolean Implements GWTInterface.CleanObject
        CleanObject = True
    End Function

    Function IsObjectValid(ByRef O As Object) As Boolean Implements GWTInterface.IsObjectValid
        IsObjectValid = True
    End Function

    Function EndRun() As Boolean Implements GWTInterface.EndRun
        Return True
    End Function

    Function BeginTransaction() As Boolean Implements GWTInterface.BeginTransaction
        ' No transaction is opened or closed, so persistence depends solely on the GCommit flag
        ' given to AddNew.
        Return True
    End Function

    Function EndTransaction(ByRef commit As Boolean) As Boolean Implements GWTInterface.EndTransaction
        Return True
    End Function

    Function EndExtract() As Boolean Implements GWTInterface.EndExtract
        Return True
    End Function

    Function BeginExtract(ByRef Import As GImport) As Boolean Implements GWTInterface.BeginExtract
        Return True
    End Function

    Function GetNewObject() As Object Implements GWTInterface.GetNewObject
        GetNewObject = New GSMIOrder
    End Function

    ''' <summary>
    ''' A scratch GOrder is rebuilt from the work table, company and order code that InitObject and
    ''' InitField placed on the row. It then looks up the order item by the internal reference
    ''' InitField stored.
    ''' </summary>
    Function AddNew(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.AddNew
        Dim tmpSOOrder As New GSOOrder
        Dim tmpOrder As New GOrder
        Dim SOOrderInternalRef As New GBasic.GBDouble
        Dim PSMIOrder As GSMIOrder
        Dim i As Short

        PSMIOrder = O
        tmpOrder.WorkTable = PSMIOrder.WorkTable
        tmpOrder.CompanyCode.Value = PSMIOrder.Companycode.Value
        tmpOrder.Code.Value = PSMIOrder.Order_Code.Value
        ' SOOrder_InternalRef is only set by an ERI_SO_ExternalRef column; without that column the
        ' lookup uses whatever value the new object started with.
        SOOrderInternalRef.Value = PSMIOrder.SOOrder_InternalRef
        AddNew = tmpOrder.FindSOOrder(SOOrderInternalRef, tmpSOOrder)
        If Not AddNew Then
            ' The missing item's internal reference is put into the error so the failing row can
            ' be identified.
            GGIMPI.Error.InitWithString(MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrObjectNotFound, True), , "GWTOrderMoreInfo", "GWTInterface_AddNew", "InternalRef=" & PSMIOrder.SOOrder_InternalRef, "", 0, "")
        End If
        If AddNew Then
            ' One record is written per unit, with NumOrder counting from 1. For example, Quantity
            ' 3 gives NumOrder 1, 2, 3. Quantity 0 writes nothing yet returns True. The first
            ' failure stops the loop, and records already written are not undone here. The counter
            ' is a Short, which bounds the quantities it can count through.
            For i = 1 To tmpSOOrder.Quantity
                PSMIOrder.NumOrder = i
                AddNew = PSMIOrder.AddNew(GCommit)
                If Not AddNew Then Exit For
            Next
        End If
    End Function

    Function Delete(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Delete
        ' Deleting extra info is unsupported: it records an error and returns False.
        GGIMPI.Error.InitWithString("Non implémenté", , "GWTOrderMoreInfo", "GWTInterface_Delete", "", "", 0, "")
        Delete = False
    End Function

    Function Update(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Update
        GGIMPI.Error.InitWithString("Non implémenté", , "GWTOrderMoreInfo", "GWTInterface_Update", "", "", 0, "")
        Update = False
    End Function

    Sub InitObject(ByRef O As Object) Implements GWTInterface.InitObject
        Dim PSMIOrder As GSMIOrder

        PSMIOrder = O
        PSMIOrder.Companycode.Value = GGIMPI.Cashier.CompanyCode.Value
        PSMIOrder.MoreInfoCompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
        ' A fresh internal reference is generated once per row. AddNew's loop reuses this same
        ' object, so its copies differ only by NumOrder.
        PSMIOrder.InternalRef = GBasicGBGlobal_definst.GB.InternalRef()
        ' The work table must match the order worker's, because AddNew copies it onto the scratch
        ' GOrder used for the item lookup.
        PSMIOrder.WorkTable = GGCLient.GDeclaration.EOrderWorkTable.EOWTOrder
    End Sub

    ''' <summary>
    ''' Maps one imported column onto the extra-info record. Unlisted codes are accepted and
    ''' ignored.
    ''' </summary>
    Function InitField(ByRef CurField As GColImp, ByRef O As Object) As Boolean Implements GWTInterface.InitField
        Dim tmpSOOrder As New GSOOrder
        Dim PSMIOrder As GSMIOrder

        PSMIOrder = O
        InitField = True
        Select Case CurField.RefInfo_Code
            Case GDeclaration.ERefInfoCode.ERI_SO_ExternalRef
                ' The order item is searched by external reference within the cashier's company
                ' and the EOWTOrder work table.
                InitField = tmpSOOrder.FindFromExternalRef(GGIMPI.Cashier.CompanyCode, CurField.Value, GGCLient.GDeclaration.EOrderWorkTable.EOWTOrder)
                If Not InitField Then
                    GGIMPI.Error.InitWithString(MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrObjNotFoundFromRef, True), , "GWTOrderMoreInfo", "GWTInterface_InitField", "Ref=" & CurField.Value.Value, "", 0, "")
                End If
                If InitField Then
                    ' Both values copied here are what AddNew later needs to find the item again
                    ' and to learn its quantity.
                    PSMIOrder.SOOrder_InternalRef = tmpSOOrder.InternalRef
                    PSMIOrder.Order_Code.Value = tmpSOOrder.Order_Code.Value
                End If
            Case GDeclaration.ERefInfoCode.ERI_SMI_Code
                InitField = SetFieldText(CurField, PSMIOrder.MoreInfoCode, True)
            Case GDeclaration.ERefInfoCode.ERI_SMI_Info
                InitField = SetFieldText(CurField, PSMIOrder.Info, True)
        End Select
    End Function
End Class

' Adapts badge-history records to the GWTInterface import protocol. GetNewObject supplies the
' object, and InitObject seeds defaults that InitField then overwrites column by column. AddNew,
' Update, Delete and FindObject then act on the result. Every lookup keys on company code, badge
' number and client code through FindBadgeHistoFromClientAndSerialNumber, and transactions go
' through the shared GGC client-base object. Permission depends on the SCRMClientManagement
' company right, and the validation, cleaning and extract hooks accept everything.
Imports GBasic.GDeclaration
Imports GData
Imports GGCLient
Imports GGCardSystem
Friend Class GWTBadgeHisto
    Implements GWTInterface

    Public Function GetBaseId() As String Implements GWTInterface.GetBaseId
        GetBaseId = "GGClient"
    End Function

    Public Function GetBaseType() As EDBDriverType Implements GWTInterface.GetBaseType
        GetBaseType = GGCLientGGCGlobal_definst.GGC.BaseType
    End Function

    Public Function FindObject(ByRef O As Object) As Boolean Implements GWTInterface.FindObject
        Dim Bh As GGCLient.GBadgeHisto

        Bh = O
        ' Bh is passed as the result argument, so on success the caller's object holds the stored
        ' row. On failure the three key values go to the error info.
        FindObject = GGCLientGGCGlobal_definst.GGC.FindBadgeHistoFromClientAndSerialNumber(Bh.CompanyCode, Bh.NumBadge, Bh.Client_Code, False, Bh)
        If FindObject = False Then
            GGIMPI.Error.Info = "NumBadge=" & Bh.NumBadge.Value & ",Client=" & Bh.Client_Code.Value & ",Valid=" & Bh.Valid.Value
        End If
    End Function

    Public Function IsDataOperationAllowed(ByRef DataOperation As GDeclaration.EDataOperation) As Boolean Implements GWTInterface.IsDataOperationAllowed
        IsDataOperationAllowed = True
    End Function

    Public Function IsAllowed() As Boolean Implements GWTInterface.IsAllowed
        IsAllowed = GGIMPI.company.Allow("SCRMClientManagement")
    End Function

    Public Function CleanObject(ByRef O As Object) As Boolean Implements GWTInterface.CleanObject
        CleanObject = True
    End Function

    Public Function IsObjectValid(ByRef O As Object) As Boolean Implements GWTInterface.IsObjectValid
        IsObjectValid = True
    End Function

    Public Function EndRun() As Boolean Implements GWTInterface.EndRun
        EndRun = True
    End Function

    Public Function BeginTransaction() As Boolean Implements GWTInterface.BeginTransaction
        BeginTransaction = GGCLientGGCGlobal_definst.GGC.BeginTransaction()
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
        GetNewObject = New GBadgeHisto
    End Function

    Public Function AddNew(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.AddNew
        Dim Tmp As New GBadgeHisto
        Dim Bh As GBadgeHisto
        Dim bRet As Boolean
        Dim bAlreadyDefined As Boolean

        Bh = O
        bRet = False
        bAlreadyDefined = False

        ' The duplicate check runs only when both keys are non-empty; with either blank, the
        ' insert is attempted unchecked. Tmp receives the match so that the imported values in Bh
        ' are not overwritten.
        If Bh.NumBadge.Value <> "" And Bh.Client_Code.Value <> "" Then

            bAlreadyDefined = GGCLientGGCGlobal_definst.GGC.FindBadgeHistoFromClientAndSerialNumber(Bh.CompanyCode, Bh.NumBadge, Bh.Client_Code, False, Tmp)
            If bAlreadyDefined = True Then
                ' AddNew then returns False without inserting.
                GBasicGBGlobal_definst.GB.Error.Info = "ObjDuplicated"
            End If

        End If

        If bAlreadyDefined = False Then

            bRet = Bh.AddNew(GCommit)

        End If

        AddNew = bRet

    End Function

    Public Function Delete(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Delete
        Dim Bh As GBadgeHisto
        Dim bRet As Boolean
        Dim bAlreadyDefined As Boolean

        Bh = O
        ' Starting at True means a row with a blank badge number or client code is deleted as
        ' given, with no lookup. A lookup that finds nothing leaves bRet True and deletes nothing.
        bAlreadyDefined = True
        bRet = True


        If Bh.NumBadge.Value <> "" And Bh.Client_Code.Value <> "" Then
            ' Looking up into Bh replaces its imported fields with the stored record, so Delete
            ' acts on the row found in the base.
            bAlreadyDefined = GGCLientGGCGlobal_definst.GGC.FindBadgeHistoFromClientAndSerialNumber(Bh.CompanyCode, Bh.NumBadge, Bh.Client_Code, False, Bh)
        End If
        If bAlreadyDefined = True Then

            bRet = Bh.Delete(GCommit)

        End If

        Delete = bRet

    End Function

    Public Function Update(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Update
        Dim Tmp As New GBadgeHisto
        Dim Bh As GBadgeHisto
        Dim bRet As Boolean
        Dim bFound As Boolean

        Bh = O
        ' Blank keys skip the lookup and update with the InternalRef assigned in InitObject. A
        ' lookup that finds nothing returns True without updating.
        bFound = True
        bRet = True


        If Bh.NumBadge.Value <> "" And Bh.Client_Code.Value <> "" Then
            bFound = GGCLientGGCGlobal_definst.GGC.FindBadgeHistoFromClientAndSerialNumber(Bh.CompanyCode, Bh.NumBadge, Bh.Client_Code, False, Tmp)
            If bFound = True Then
                ' Only InternalRef is taken from the stored row, so the update targets the
                ' existing record while keeping every imported value.
                Bh.InternalRef.Value = Tmp.InternalRef.Value
            End If
        End If
        If bFound = True Then

            bRet = Bh.Update(GCommit)

        End If

        Update = bRet

    End Function

    Public Sub InitObject(ByRef O As Object) Implements GWTInterface.InitObject

        Dim Bh As GBadgeHisto

        Bh = O

        ' Client_Code starts blank, so a client column (code or external reference) has to supply
        ' it. A new InternalRef is drawn for each object, so AddNew inserts under a fresh key.
        Bh.CompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
        Bh.Client_Code.Value = ""
        Bh.InternalRef.Value = CStr(GBasicGBGlobal_definst.GB.InternalRef())
        Bh.Valid.Value = True
        Bh.Manual.Value = True
        Bh.CashState_InternalRef.Value = ""

    End Sub

    Public Function InitField(ByRef CurField As GColImp, ByRef O As Object) As Boolean Implements GWTInterface.InitField
        Dim Num As Integer
        Dim Bh As GBadgeHisto
        Dim Tiers As New GClient

        Bh = O
        InitField = True

        Select Case CurField.RefInfo_Code

            Case GDeclaration.ERefInfoCode.ERI_CLI_ExternalRef

                ' Resolves an external client reference to a client code within the cashier's
                ' company. An unknown reference makes the field fail and leaves Client_Code
                ' unchanged. If the file also has an ERI_CLI_Code column, whichever is processed
                ' last wins.
                InitField = GGCLientGGCGlobal_definst.GGC.FindClientFromRef(GGIMPI.Cashier.CompanyCode, CurField.Value, Tiers)
                If InitField = True Then
                    Bh.Client_Code.Value = Tiers.Code.Value
                End If

            Case GDeclaration.ERefInfoCode.ERI_CLI_Code
                InitField = GWGlobal.SetFieldText(CurField, Bh.Client_Code)

            Case GDeclaration.ERefInfoCode.ERI_BH_NumBadge
                InitField = GWGlobal.SetFieldText(CurField, Bh.NumBadge)

            Case GDeclaration.ERefInfoCode.ERI_BH_DeliveryDate
                InitField = GWGlobal.SetFieldDate(CurField, Bh.DeliveryDate)

            Case GDeclaration.ERefInfoCode.ERI_BH_Valid
                InitField = GWGlobal.SetFieldBoolean(CurField, Bh.Valid)

            Case GDeclaration.ERefInfoCode.ERI_BH_CauseDate
                InitField = GWGlobal.SetFieldDate(CurField, Bh.CauseDate)

            Case GDeclaration.ERefInfoCode.ERI_BH_CauseListCode
                InitField = GWGlobal.SetFieldText(CurField, Bh.Cause_ListCode)

            Case GDeclaration.ERefInfoCode.ERI_BH_EndValidityDate
                InitField = GWGlobal.SetFieldDate(CurField, Bh.EndValidityDate)

            Case GDeclaration.ERefInfoCode.ERI_BH_CardSystemCode
                ' Num is a parse buffer; the badge field is assigned only after a successful
                ' numeric conversion. Codes not listed in this Select leave InitField True and are
                ' ignored.
                InitField = GWGlobal.SetFieldNum(CurField, Num)
                If InitField Then Bh.CardSystemCode = Num

            Case GDeclaration.ERefInfoCode.ERI_BH_CardType
                InitField = GWGlobal.SetFieldNum(CurField, Num)
                If InitField Then Bh.CardType = Num

            Case GDeclaration.ERefInfoCode.ERI_BH_ContractCode
                InitField = GWGlobal.SetFieldText(CurField, Bh.ContractCode)

        End Select

    End Function

End Class

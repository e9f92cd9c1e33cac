' Adapts client records to the same GWTInterface import protocol. GetNewObject supplies a client,
' InitObject seeds company, validity and timestamps, and InitField maps each imported column onto
' a client field; the data operations then act on the result. FindObject identifies a client by
' Code when one is given, falling back to the external reference CExternalRef. Duplicate detection
' and deletion use only the external reference. IsObjectValid is the one real check, requiring a
' nine-character numeric code. Transactions go through the shared GGC client-base object, and
' permission depends on the SCRMClientManagement right.
Imports GData
Imports GSDControl
Imports GPLApplication

Friend Class GWTClient
    Implements GWTInterface

    Public Function GetBaseId() As String Implements GWTInterface.GetBaseId
        ' This is the same base identifier as the badge-history adapter, so both record types work
        ' against the same base.
        GetBaseId = "GGClient"
    End Function
    Public Function GetBaseType() As GBasic.GDeclaration.EDBDriverType Implements GWTInterface.GetBaseType
        GetBaseType = GGCLientGGCGlobal_definst.GGC.BaseType
    End Function

    Public Function FindObject(ByRef O As Object) As Boolean Implements GWTInterface.FindObject

        Dim Tiers As GGCLient.GClient

        Tiers = O
        ' Trim makes a code of only spaces count as absent. With a code, the lookup by code is
        ' tried first and the external reference is the fallback. Each successful lookup loads the
        ' stored client into Tiers.
        If Trim(Tiers.Code.Value) <> "" Then
            FindObject = GGCLientGGCGlobal_definst.GGC.FindClient(Tiers.CompanyCode, Tiers.Code, Tiers)
            If FindObject = False Then
                ' This is recorded before the fallback. If the external reference also fails, the
                ' error info is overwritten with that reference, so only the last failing key is
                ' reported.
                GGIMPI.Error.Info = "Code=" & Tiers.Code.Value

                FindObject = GGCLientGGCGlobal_definst.GGC.FindClientFromRef(Tiers.CompanyCode, _
                                                    Tiers.CExternalRef, _
                                                    Tiers)
                If FindObject = False Then
                    GGIMPI.Error.Info = "CExternalRef=" & Tiers.CExternalRef.Value
                End If
            End If
        Else
            FindObject = GGCLientGGCGlobal_definst.GGC.FindClientFromRef(Tiers.CompanyCode, _
                                                Tiers.CExternalRef, _
                                                Tiers)
            If FindObject = False Then
                GGIMPI.Error.Info = "CExternalRef=" & Tiers.CExternalRef.Value
            End If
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
        Dim Tiers As GGCLient.GClient

        Tiers = O
        ' The code must be numeric and exactly nine characters long: "123456789" passes, while
        ' "12345678" (eight characters) and "12345678A" (not numeric) fail. A client whose code
        ' column was absent keeps the blank set by InitObject and fails here. The code value is
        ' passed on for the error report.
        IsObjectValid = Validator.IsFieldValid((IsNumeric(Tiers.Code.Value) And (Len(Tiers.Code.Value) = 9)), GValidator.EErrValidity.EEVInvalidClientCode, Tiers.Code.Value)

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

        GetNewObject = New GGCLient.GClient

    End Function

    Public Function AddNew(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.AddNew
        Dim Tmp As New GGCLient.GClient
        Dim Clt As GGCLient.GClient
        Dim Bol As Boolean
        Dim bAlreadyDefined As Boolean

        Clt = O
        Bol = False
        bAlreadyDefined = False

        ' Duplicates are checked by external reference only, not by Code, and a blank reference
        ' skips the check and inserts directly. The match goes to Tmp so that Clt keeps its
        ' imported values.
        If Trim(Clt.CExternalRef.Value) <> "" Then
            bAlreadyDefined = GGCLientGGCGlobal_definst.GGC.FindClientFromRef(Clt.CompanyCode, Clt.CExternalRef, Tmp)

            If bAlreadyDefined = True Then
                GBasicGBGlobal_definst.GB.Error.Info = "ObjDuplicated"
            End If
        End If
        If bAlreadyDefined = False Then
            Bol = Clt.AddNew(GCommit)
        End If

        AddNew = Bol

    End Function

    Public Function Delete(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Delete
        Dim Clt As GGCLient.GClient
        Dim Bol As Boolean
        Dim bAlreadyDefined As Boolean

        Clt = O
        ' Starting at True means a blank external reference deletes with the fields as imported. A
        ' reference that finds nothing skips the delete and still returns True.
        bAlreadyDefined = True
        Bol = True

        If Trim(Clt.CExternalRef.Value) <> "" Then
            ' The lookup loads the stored client into Clt, replacing the imported values before
            ' deletion.
            bAlreadyDefined = GGCLientGGCGlobal_definst.GGC.FindClientFromRef(Clt.CompanyCode, Clt.CExternalRef, Clt)
        End If
        If bAlreadyDefined = True Then
            Bol = Clt.Delete(GCommit)
        End If

        Delete = Bol

    End Function

    Public Function Update(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Update
        Dim Clt As GGCLient.GClient

        Clt = O
        ' Unlike AddNew and Delete, there is no lookup here, so the update uses whatever identity
        ' Clt already holds.
        Update = Clt.Update(GCommit)

    End Function

    Public Sub InitObject(ByRef O As Object) Implements GWTInterface.InitObject
        Dim Tiers As GGCLient.GClient

        Tiers = O

        ' Both timestamps start as the current time. Code starts blank so that InitField's code
        ' rule can tell whether a code has been set yet.
        Tiers.CompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
        Tiers.Code.Value = ""
        Tiers.Valid.Value = True
        Tiers.InsertDate.Value = Now
        Tiers.UpdateDate.Value = Now

    End Sub

    Public Function InitField(ByRef CurField As GColImp, ByRef O As Object) As Boolean Implements GWTInterface.InitField

        Dim Tiers As GGCLient.GClient

        Tiers = O
        InitField = True

        ' Any RefInfo code not listed leaves InitField True, so unknown columns are skipped
        ' without error.
        Select Case CurField.RefInfo_Code

            Case GDeclaration.ERefInfoCode.ERI_CLI_Code
                ' Only the first code column is taken: once Code is non-empty, later ERI_CLI_Code
                ' columns are ignored and InitField stays True.
                If Tiers.Code.Value = "" Then
                    InitField = GWGlobal.SetFieldText(CurField, Tiers.Code, False)
                End If

            Case GDeclaration.ERefInfoCode.ERI_CLI_Name
                InitField = GWGlobal.SetFieldText(CurField, Tiers.Name)
            Case GDeclaration.ERefInfoCode.ERI_CLI_Surname
                InitField = GWGlobal.SetFieldText(CurField, Tiers.SurName)
            Case GDeclaration.ERefInfoCode.ERI_CLI_Sex
                InitField = GWGlobal.SetFieldText(CurField, Tiers.Sex)
            Case GDeclaration.ERefInfoCode.ERI_CLI_BirthDate
                InitField = GWGlobal.SetFieldDate(CurField, Tiers.BirthDate)
            Case GDeclaration.ERefInfoCode.ERI_CLI_Mailing
                InitField = GWGlobal.SetFieldBoolean(CurField, Tiers.Mailing)
            Case GDeclaration.ERefInfoCode.ERI_CLI_CommercialMailing
                InitField = GWGlobal.SetFieldBoolean(CurField, Tiers.CommercialMailing)
            Case GDeclaration.ERefInfoCode.ERI_CLI_ThirdPartMailing
                InitField = GWGlobal.SetFieldBoolean(CurField, Tiers.ThirdPartMailing)

            Case GDeclaration.ERefInfoCode.ERI_CLI_Address1
                InitField = GWGlobal.SetFieldText(CurField, Tiers.Address1)
            Case GDeclaration.ERefInfoCode.ERI_CLI_Address2
                InitField = GWGlobal.SetFieldText(CurField, Tiers.Address2)
            Case GDeclaration.ERefInfoCode.ERI_CLI_Address3
                InitField = GWGlobal.SetFieldText(CurField, Tiers.Address3)
            Case GDeclaration.ERefInfoCode.ERI_CLI_Address4
                InitField = GWGlobal.SetFieldText(CurField, Tiers.Address4)
            Case GDeclaration.ERefInfoCode.ERI_CLI_PostCode
                InitField = GWGlobal.SetFieldText(CurField, Tiers.PostCode)
            Case GDeclaration.ERefInfoCode.ERI_CLI_Town
                InitField = GWGlobal.SetFieldText(CurField, Tiers.Town)
            Case GDeclaration.ERefInfoCode.ERI_CLI_CountryCode
                InitField = GWGlobal.SetFieldText(CurField, Tiers.Country_ListCode)
            Case GDeclaration.ERefInfoCode.ERI_CLI_Nationality
                InitField = GWGlobal.SetFieldText(CurField, Tiers.Nationality_ListCode)

            Case GDeclaration.ERefInfoCode.ERI_CLI_TelephonNumber
                InitField = GWGlobal.SetFieldText(CurField, Tiers.TelephonNumber)
            Case GDeclaration.ERefInfoCode.ERI_CLI_MobileNumber
                InitField = GWGlobal.SetFieldText(CurField, Tiers.MobilNumber)
            Case GDeclaration.ERefInfoCode.ERI_CLI_FaxNumber
                InitField = GWGlobal.SetFieldText(CurField, Tiers.FaxNumber)
            Case GDeclaration.ERefInfoCode.ERI_CLI_Mail
                InitField = GWGlobal.SetFieldText(CurField, Tiers.Mail)

            Case GDeclaration.ERefInfoCode.ERI_CLI_IdentityListCode
                InitField = GWGlobal.SetFieldText(CurField, Tiers.Identity_ListCode)
            Case GDeclaration.ERefInfoCode.ERI_CLI_IdentityNum
                InitField = GWGlobal.SetFieldText(CurField, Tiers.IdentityNum)
            Case GDeclaration.ERefInfoCode.ERI_CLI_Comment
                InitField = GWGlobal.SetFieldText(CurField, Tiers.Comment)
            Case GDeclaration.ERefInfoCode.ERI_CLI_Heading
                InitField = GWGlobal.SetFieldText(CurField, Tiers.Heading_ListCode)
            Case GDeclaration.ERefInfoCode.ERI_CLI_ContractCustomerCode
                InitField = GWGlobal.SetFieldText(CurField, Tiers.ContractCustomer_Code)
                ' The contract customer's company is always set to the cashier's company, even
                ' when the code itself fails to convert.
                Tiers.ContractCustomer_CompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
            Case GDeclaration.ERefInfoCode.ERI_CLI_Type
                InitField = GWGlobal.SetFieldText(CurField, Tiers.ClientType)
            Case GDeclaration.ERefInfoCode.ERI_CLI_Valid
                InitField = GWGlobal.SetFieldBoolean(CurField, Tiers.Valid)
            Case GDeclaration.ERefInfoCode.ERI_CLI_ExternalRef
                InitField = GWGlobal.SetFieldText(CurField, Tiers.CExternalRef)
            Case GDeclaration.ERefInfoCode.ERI_CLI_NPAI
                InitField = GWGlobal.SetFieldBoolean(CurField, Tiers.NPAI)

        End Select

    End Function

End Class

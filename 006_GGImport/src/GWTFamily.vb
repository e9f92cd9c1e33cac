' Adapts the GGClient family record to GWTInterface, using the shared
' GGCLientGGCGlobal_definst.GGC instance for lookups, transactions and the base type. A family is
' matched by its external reference when one is present and by its code otherwise. The same test
' on the reference drives the duplicate check in AddNew and the lookup in Delete. Importing this
' type requires the company's SCRMFamilyManagement permission. The code column is written only
' while the record's code is empty, which InitObject ensures for new records.
Imports GBasic
Imports GData
Imports GGCLient
Friend Class GWTFamily
    Implements GWTInterface

    Public Function GetBaseId() As String Implements GWTInterface.GetBaseId
        Return "GGClient"
    End Function

    Public Function GetBaseType() As GBasic.GDeclaration.EDBDriverType Implements GWTInterface.GetBaseType
        Return GGCLientGGCGlobal_definst.GGC.BaseType
    End Function

    Public Function FindObject(ByRef O As Object) As Boolean Implements GWTInterface.FindObject
        'executed for match/update data
        Dim MyFamily As GGCLient.GFamily

        MyFamily = O

        ' Trim makes a reference of only spaces count as absent, so "  " falls back to the
        ' company-plus-code lookup.
        If Trim(MyFamily.FExternalRef.Value) <> "" Then
            FindObject = GGCLientGGCGlobal_definst.GGC.FindFamilyFromRef(MyFamily.CompanyCode, MyFamily.FExternalRef, MyFamily)
            If Not FindObject Then
                ' The error info names whichever key was used, so a miss can be traced to either
                ' the reference or the code.
                GGimpi.Error.Info = "FExternalRef=" & MyFamily.FExternalRef.Value
            End If
        Else
            FindObject = GGCLientGGCGlobal_definst.GGC.FindFamily(MyFamily.CompanyCode, MyFamily.Code, MyFamily)
            If Not FindObject Then
                GGimpi.Error.Info = "Code=" & MyFamily.Code.Value
            End If
        End If

    End Function

    Public Function IsDataOperationAllowed(ByRef DataOperation As GDeclaration.EDataOperation) As Boolean Implements GWTInterface.IsDataOperationAllowed
        Return True
    End Function

    Public Function IsAllowed() As Boolean Implements GWTInterface.IsAllowed
        ' Unlike the other adapters in this document, access is gated by the company permission
        ' SCRMFamilyManagement.
        Return GGimpi.company.Allow("SCRMFamilyManagement")
    End Function

    Public Function CleanObject(ByRef O As Object) As Boolean Implements GWTInterface.CleanObject
        Return True
    End Function

    Public Function IsObjectValid(ByRef O As Object) As Boolean Implements GWTInterface.IsObjectValid


        Return True

    End Function

    Public Function EndRun() As Boolean Implements GWTInterface.EndRun

        Return True

    End Function


    Public Function BeginTransaction() As Boolean Implements GWTInterface.BeginTransaction

        Return GGCLientGGCGlobal_definst.GGC.BeginTransaction

    End Function


    Public Function EndTransaction(ByRef commit As Boolean) As Boolean Implements GWTInterface.EndTransaction

        Return GGCLientGGCGlobal_definst.GGC.EndTransaction(commit)

    End Function

    Public Function EndExtract() As Boolean Implements GWTInterface.EndExtract


        Return True

    End Function

    Public Function BeginExtract(ByRef Import As GImport) As Boolean Implements GWTInterface.BeginExtract

        Return True

    End Function

    Public Function GetNewObject() As Object Implements GWTInterface.GetNewObject

        Return New GGCLient.GFamily

    End Function

    ''' <summary>
    ''' The duplicate check runs only for a non-blank external reference. A family with a blank
    ''' reference is added without one. Tmp receives the lookup result, so MyFamily keeps the
    ''' imported values.
    ''' </summary>
    Public Function AddNew(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.AddNew

        Dim Tmp As New GGCLient.GFamily
        Dim Res As Boolean
        Dim bFound As Boolean
        Dim MyFamily As GGCLient.GFamily


        MyFamily = O
        'initialization
        Res = False
        bFound = False
        'testing duplicate
        If Trim(MyFamily.FExternalRef.Value) <> "" Then
            bFound = GGCLientGGCGlobal_definst.GGC.FindFamilyFromRef(MyFamily.CompanyCode, MyFamily.FExternalRef, Tmp)
            If bFound Then
                ' The duplicate is reported through GB's error info, not the GGimpi.Error used by
                ' FindObject. Res stays False, so nothing is added.
                GBasicGBGlobal_definst.GB.Error.Info = "ObjDuplicated"
            End If
        End If
        If Not bFound Then
            'action
            Res = MyFamily.AddNew(GCommit)
        End If

        Return Res

    End Function

    Public Function Delete(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Delete


        Dim bFound As Boolean
        Dim Fmy As GGCLient.GFamily
        Dim res As Boolean

        Fmy = O

        bFound = True
        res = True
        ' With a reference, the stored family is looked up into Fmy, replacing its imported
        ' values. If none is found, nothing is deleted and True is still returned. Without a
        ' reference, Fmy is deleted as passed in.
        If Trim(Fmy.FExternalRef.Value) <> "" Then
            bFound = GGCLientGGCGlobal_definst.GGC.FindFamilyFromRef(Fmy.CompanyCode, Fmy.FExternalRef, Fmy)
        End If

        If bFound Then
            res = Fmy.Delete(False, GCommit)
        End If

        Return res
    End Function

    Public Function Update(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Update

        Dim Fmy As GGCLient.GFamily

        Fmy = O

        ' Update delegates to the record with the caller's commit flag and does no lookup of its
        ' own.
        Return Fmy.Update(GCommit)

    End Function

    Public Sub InitObject(ByRef O As Object) Implements GWTInterface.InitObject

        Dim Fmy As GGCLient.GFamily

        Fmy = O
        Fmy.CompanyCode.Value = GGimpi.Cashier.CompanyCode.Value
        ' Clearing the code lets InitField accept the imported code column.
        Fmy.Code.Value = ""
    End Sub

    Public Function InitField(ByRef CurField As GColImp, ByRef O As Object) As Boolean Implements GWTInterface.InitField

        Dim Fmy As GGCLient.GFamily

        Fmy = O

        InitField = True

        Select Case CurField.RefInfo_Code

            Case GDeclaration.ERefInfoCode.ERI_FMY_Code
                ' The code is taken from the column only while it is empty, so a code already on
                ' the object is kept. This is the one text column passed False as the third
                ' argument.
                If Fmy.Code.Value = "" Then
                    InitField = GWGlobal.SetFieldText(CurField, Fmy.Code, False)
                End If
            Case GDeclaration.ERefInfoCode.ERI_FMY_Label
                InitField = GWGlobal.SetFieldText(CurField, Fmy.Label, True)
            Case GDeclaration.ERefInfoCode.ERI_FMY_TypeListCode
                InitField = GWGlobal.SetFieldText(CurField, Fmy.FamilyType_ListCode, True)
            Case GDeclaration.ERefInfoCode.ERI_FMY_ExternalRef
                InitField = GWGlobal.SetFieldText(CurField, Fmy.FExternalRef, True)
            Case GDeclaration.ERefInfoCode.ERI_FMY_Mailing
                InitField = GWGlobal.SetFieldBoolean(CurField, Fmy.Mailing)
        End Select
    End Function

End Class

' Adapts the GData info-list record to GWTInterface by straight delegation. Records are matched by
' company plus code, and are added, updated and deleted through the record's own methods.
' Transactions run on the shared GD instance. No permission, cleaning or validity rule applies, so
' every such hook returns True. InitObject supplies only the company code from the cashier, and
' InitField maps just the code and label columns.
Imports GBasic
Imports GData
Friend Class GWTInfoList
    Implements GWTInterface

    Public Function GetBaseId() As String Implements GWTInterface.GetBaseId
        Return "GData"
    End Function

    Public Function GetBaseType() As GBasic.GDeclaration.EDBDriverType Implements GWTInterface.GetBaseType
        Return GDataGDGlobal_definst.GD.BaseType
    End Function

    Public Function FindObject(ByRef O As Object) As Boolean Implements GWTInterface.FindObject
        'executed for match/update data
        Dim InfoList As GData.GInfoList

        InfoList = O
        ' The company code comes from InitObject and the code from its column. On a hit, the
        ' stored list is loaded into the same object that supplied the key.
        FindObject = GDataGDGlobal_definst.GD.FindInfoList(InfoList.CompanyCode, InfoList.Code, InfoList)
        If Not FindObject Then
            ' On a miss only the error info is set, naming the code, and False goes back to the
            ' caller.
            GGimpi.Error.Info = "Code=" & InfoList.Code.Value
        End If
    End Function

    Public Function IsDataOperationAllowed(ByRef DataOperation As GDeclaration.EDataOperation) As Boolean Implements GWTInterface.IsDataOperationAllowed
        Return True
    End Function

    Public Function IsAllowed() As Boolean Implements GWTInterface.IsAllowed
        Return True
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
        ' Both transaction calls go to the shared GD instance; the commit flag is passed through
        ' unchanged.
        Return GDataGDGlobal_definst.GD.BeginTransaction
    End Function

    Public Function EndTransaction(ByRef commit As Boolean) As Boolean Implements GWTInterface.EndTransaction
        Return GDataGDGlobal_definst.GD.EndTransaction(commit)
    End Function

    Public Function EndExtract() As Boolean Implements GWTInterface.EndExtract
        Return True
    End Function

    Public Function BeginExtract(ByRef Import As GImport) As Boolean Implements GWTInterface.BeginExtract
        Return True
    End Function

    Public Function GetNewObject() As Object Implements GWTInterface.GetNewObject
        Return New GData.GInfoList
    End Function

    Public Function AddNew(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.AddNew
        ' The list is added without any existence check; the result is whatever the record's
        ' AddNew reports.
        Return CType(O, GData.GInfoList).AddNew(GCommit)
    End Function

    Public Function Delete(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Delete
        Return CType(O, GData.GInfoList).Delete(GCommit)
    End Function

    Public Function Update(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Update
        Return CType(O, GData.GInfoList).Update(GCommit)
    End Function

    Public Sub InitObject(ByRef O As Object) Implements GWTInterface.InitObject
        Dim InfoList As GData.GInfoList
        InfoList = O
        ' This is the only default. The company part of FindObject's key comes from here because
        ' no column maps it.
        InfoList.CompanyCode.Value = GGimpi.Cashier.CompanyCode.Value
    End Sub

    Public Function InitField(ByRef CurField As GColImp, ByRef O As Object) As Boolean Implements GWTInterface.InitField
        Dim InfoList As GData.GInfoList
        InfoList = O

        ' Columns not listed are ignored and count as accepted.
        InitField = True

        Select Case CurField.RefInfo_Code
            Case GDeclaration.ERefInfoCode.ERI_IL_Code
                InitField = GWGlobal.SetFieldText(CurField, InfoList.Code, True)
            Case GDeclaration.ERefInfoCode.ERI_IL_Label
                InitField = GWGlobal.SetFieldText(CurField, InfoList.Label, True)
        End Select

    End Function

End Class

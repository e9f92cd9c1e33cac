' Adapts the GData info-list item record to GWTInterface in the same way as the info-list adapter,
' except that an item is keyed by company, parent list code and item code. The parent list code is
' read from the ERI_IL_Code column, the same reference code the info-list adapter uses for its own
' code. Every permission, cleaning and validity hook returns True. Record changes are delegated to
' the item itself, and transactions to the shared GD instance.
Imports GBasic
Imports GData
Friend Class GWTInfoListItem
    Implements GWTInterface

    Public Function GetBaseId() As String Implements GWTInterface.GetBaseId
        Return "GData"
    End Function

    Public Function GetBaseType() As GBasic.GDeclaration.EDBDriverType Implements GWTInterface.GetBaseType
        Return GDataGDGlobal_definst.GD.BaseType
    End Function

    Public Function FindObject(ByRef O As Object) As Boolean Implements GWTInterface.FindObject
        'executed for match/update data
        Dim InfoListItem As GData.GInfoListItem

        InfoListItem = O
        ' All three key parts must be set before the call: the company from InitObject, and the
        ' list and item codes from their columns. On a hit the item is loaded into the same
        ' object.
        FindObject = GDataGDGlobal_definst.GD.FindInfoListItem(InfoListItem.CompanyCode, InfoListItem.InfoList_Code, InfoListItem.Code, InfoListItem)
        If Not FindObject Then
            ' The message names both the list and the item code, so a miss on an item code shared
            ' by several lists can be told apart.
            GGimpi.Error.Info = "InfoList=" & InfoListItem.InfoList_Code.Value & ",Code=" & InfoListItem.Code.Value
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
        ' Transactions use the same shared GD instance as the info-list adapter.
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
        Return New GData.GInfoListItem
    End Function

    Public Function AddNew(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.AddNew
        ' The item is added without checking that it exists or that its parent list does; the
        ' result is the record's own AddNew outcome.
        Return CType(O, GData.GInfoListItem).AddNew(GCommit)
    End Function

    Public Function Delete(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Delete
        Return CType(O, GData.GInfoListItem).Delete(GCommit)
    End Function

    Public Function Update(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Update
        Return CType(O, GData.GInfoListItem).Update(GCommit)
    End Function

    Public Sub InitObject(ByRef O As Object) Implements GWTInterface.InitObject
        Dim InfoListItem As GData.GInfoListItem
        InfoListItem = O
        ' Only the company code is preset; the list and item codes come from columns.
        InfoListItem.CompanyCode.Value = GGimpi.Cashier.CompanyCode.Value
    End Sub

    Public Function InitField(ByRef CurField As GColImp, ByRef O As Object) As Boolean Implements GWTInterface.InitField
        Dim InfoListItem As GData.GInfoListItem
        InfoListItem = O

        ' Starts True, so an unmapped column is accepted and ignored.
        InitField = True

        Select Case CurField.RefInfo_Code
            Case GDeclaration.ERefInfoCode.ERI_IL_Code
                ' ERI_IL_Code fills the parent list code here, not the item's own code, which
                ' comes from ERI_ILI_Code.
                InitField = GWGlobal.SetFieldText(CurField, InfoListItem.InfoList_Code, True)
            Case GDeclaration.ERefInfoCode.ERI_ILI_Code
                InitField = GWGlobal.SetFieldText(CurField, InfoListItem.Code, True)
            Case GDeclaration.ERefInfoCode.ERI_ILI_Label
                InitField = GWGlobal.SetFieldText(CurField, InfoListItem.Label, True)
        End Select

    End Function

End Class

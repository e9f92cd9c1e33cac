' Imports extra-info records for sale operations of the connected cash state through the
' GWTInterface contract. BeginExtract refuses to start without a connected cash state. InitObject
' seeds each new record with company, cash state and a fresh internal reference. InitField fills
' it column by column and resolves the parent operation. AddNew then writes one record per unit of
' that operation's quantity. Only inserts are accepted, and cancelling the transaction deletes the
' cash state file.
Option Strict Off
Option Explicit On

Class GWTSSaleMoreInfo
    Implements GWTInterface

#Region "Version information"
#End Region

    Public Function GetBaseId() As String Implements GWTInterface.GetBaseId
        GetBaseId = "GSale"
    End Function

    Public Function GetBaseType() As GBasic.GDeclaration.EDBDriverType Implements GWTInterface.GetBaseType
        GetBaseType = GBasic.GDeclaration.EDBDriverType.EDBDriverGSale
    End Function

    ''' <summary>
    ''' Lookup of existing records is not supported here: it logs an error and always returns False,
    ''' like Delete and Update below.
    ''' </summary>
    Public Function FindObject(ByRef O As Object) As Boolean Implements GWTInterface.FindObject
        GGlobal.GGIMPI.Error.InitWithString("Non implémenté", GBasic.GDeclaration.EErrorLevel.EERROR, "GWTSSaleMoreInfo", "GWTInterface_FindObject", "", "", 0, "")
        FindObject = False
    End Function

    Public Function IsDataOperationAllowed(ByRef DataOperation As GDeclaration.EDataOperation) As Boolean Implements GWTInterface.IsDataOperationAllowed
        ' Insert is the only data operation accepted; every other EDataOperation value yields
        ' False.
        IsDataOperationAllowed = (DataOperation = GDeclaration.EDataOperation.EDOInsert)
    End Function

    Public Function IsAllowed() As Boolean Implements GWTInterface.IsAllowed
        IsAllowed = True
    End Function

    Public Function CleanObject(ByRef O As Object) As Boolean Implements GWTInterface.CleanObject
        CleanObject = True
    End Function

    Public Function IsObjectValid(ByRef O As Object) As Boolean Implements GWTInterface.IsObjectValid
        ' Validity depends only on the current season status; the content of O is not inspected.
        IsObjectValid = CBool(GGlobal.Validator.IsSeasonStatusValid())
    End Function

    Public Function EndRun() As Boolean Implements GWTInterface.EndRun
        EndRun = True
    End Function

    Public Function BeginTransaction() As Boolean Implements GWTInterface.BeginTransaction
        BeginTransaction = True
    End Function

    Public Function EndTransaction(ByRef commit As Boolean) As Boolean Implements GWTInterface.EndTransaction
        Dim SCashStateFile As GBasic.GBasicFile = New GBasic.GBasicFile()
        Dim SCashStateFilePath As String = ""
        'on supprime le fichier d'état en cas de cancel de l'import
        If commit = False And UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsSCashStateConnected() Then
            If UpgradeSupport.GSaleGSLGlobal_definst.GSL.GetSCashStateFilePath(SCashStateFilePath) Then
                ' The state is disconnected before its file is deleted, with a 500 ms pause
                ' between the two steps.
                UpgradeSupport.GSaleGSLGlobal_definst.GSL.DisconnectSCashState()
                UpgradeSupport.GBasicGBGlobal_definst.GB.FSystem.Sleep(500)
                SCashStateFile.Path = SCashStateFilePath
                SCashStateFile.Delete()
            End If
        End If
        ' Returns True in every case, including when no path was obtained and nothing was deleted.
        EndTransaction = True
    End Function

    Public Function EndExtract() As Boolean Implements GWTInterface.EndExtract
        EndExtract = True
    End Function

    Public Function BeginExtract(ByRef Import As GImport) As Boolean Implements GWTInterface.BeginExtract
        ' The extract can only start while a cash state is connected; otherwise an error is logged
        ' and False is returned.
        BeginExtract = UpgradeSupport.GSaleGSLGlobal_definst.GSL.IsSCashStateConnected()
        If BeginExtract = False Then
            GGlobal.GGIMPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrSCSNotConnected, True), GBasic.GDeclaration.EErrorLevel.EERROR, "GWTSSaleMoreInfo", "GWTInterface_BeginExtract", "", "", 0, "")
        End If
    End Function

    Public Function GetNewObject() As Object Implements GWTInterface.GetNewObject
        GetNewObject = New GSale.GSSaleMoreInfo()
    End Function

    Public Function AddNew(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.AddNew
        Dim SOperation As GSale.GSOperation = New GSale.GSOperation()
        ' CType throws if O is not a GSSaleMoreInfo, so O must come from GetNewObject.
        Dim SSaleMoreInfo As GSale.GSSaleMoreInfo = CType(O, GSale.GSSaleMoreInfo)
        Dim I As Short
        ' Uses the reference set by InitField for ERI_SO_ExternalRef; without it the lookup fails
        ' and an error is logged.
        AddNew = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindSOperation(SSaleMoreInfo.SOperation_InternalRef, SOperation)
        If AddNew = False Then
            GGlobal.GGIMPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrObjectNotFound, True), GBasic.GDeclaration.EErrorLevel.EERROR, "GWTSSaleMoreInfo", "GWTInterface_AddNew", "InternalRef=" & SSaleMoreInfo.SOperation_InternalRef, "", 0, "")
        End If
        If AddNew = True Then
            ' Each record carries only the sign of the operation's quantity: for a quantity of -3,
            ' Quantity becomes -1 and three records are written with NumOrder 1, 2 and 3.
            SSaleMoreInfo.Quantity = CShort(IIf(SOperation.Quantity > 0, 1, -1))
            'traitement des quantités, on positionne NumOrder, puis on Renseigne les champs liés à la quantité
            For I = 1 To System.Math.Abs(SOperation.Quantity)
                SSaleMoreInfo.NumOrder = I
                ' The same object is passed on each pass with only NumOrder changed; the loop
                ' stops at the first failed insert and AddNew returns False.
                AddNew = SOperation.AddNewSSaleMoreInfo(SSaleMoreInfo, True)
                If AddNew = False Then
                    Exit For
                End If
            Next
        End If
    End Function

    Public Function Delete(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Delete
        GGlobal.GGIMPI.Error.InitWithString("Non implémenté", GBasic.GDeclaration.EErrorLevel.EERROR, "GWTSSaleMoreInfo", "GWTInterface_Delete", "", "", 0, "")
        Delete = False
    End Function

    Public Function Update(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Update
        GGlobal.GGIMPI.Error.InitWithString("Non implémenté", GBasic.GDeclaration.EErrorLevel.EERROR, "GWTSSaleMoreInfo", "GWTInterface_Update", "", "", 0, "")
        Update = False
    End Function

    Public Sub InitObject(ByRef O As Object) Implements GWTInterface.InitObject
        Dim SSaleMoreInfo As GSale.GSSaleMoreInfo
        SSaleMoreInfo = O
        SSaleMoreInfo.CompanyCode.Value = GGlobal.GGIMPI.Cashier.CompanyCode.Value
        SSaleMoreInfo.SCashState_InternalRef.Value = UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.InternalRef.Value
        ' Each new object receives a fresh internal reference from the GBasic global.
        SSaleMoreInfo.InternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef
        SSaleMoreInfo.Store.Value = True
    End Sub

    Public Function InitField(ByRef CurField As GColImp, ByRef O As Object) As Boolean Implements GWTInterface.InitField
        Dim SOperation As GSale.GSOperation = New GSale.GSOperation()
        Dim SSaleMoreInfo As GSale.GSSaleMoreInfo = CType(O, GSale.GSSaleMoreInfo)
        'Par défaut
        InitField = True

        ' Field codes not listed here keep the default True and leave the object unchanged.
        Select Case CurField.RefInfo_Code
            Case GDeclaration.ERefInfoCode.ERI_SO_ExternalRef
                ' The external reference is searched only among operations of the current cash
                ' state.
                InitField = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindSOperationFromRef(UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState, CurField.Value, SOperation)
                If InitField = False Then
                    GGlobal.GGIMPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrObjNotFoundFromRef, True), GBasic.GDeclaration.EErrorLevel.EERROR, "GWTSSaleMoreInfo", "GWTInterface_InitField", "Ref=" & SOperation.TicketLabel.Value, "", 0, "")
                End If
                If InitField = True Then
                    ' On success, the operation's internal reference is stored so that AddNew can
                    ' find the operation again.
                    SSaleMoreInfo.SOperation_InternalRef = SOperation.InternalRef
                End If
            Case GDeclaration.ERefInfoCode.ERI_SMI_Code
                InitField = GWGlobal.SetFieldText(CurField, SSaleMoreInfo.Code, True)
            Case GDeclaration.ERefInfoCode.ERI_SMI_Info
                InitField = GWGlobal.SetFieldText(CurField, SSaleMoreInfo.Info, True)
            Case GDeclaration.ERefInfoCode.ERI_SMI_Store
                InitField = GWGlobal.SetFieldBoolean(CurField, SSaleMoreInfo.Store)
        End Select
    End Function

End Class

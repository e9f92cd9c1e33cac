' Imports extra payment info records and links each one to a sale operation of the connected cash
' state, found by its external reference. The SO field is a shared helper operation. BeginExtract
' loads the company and cash-state reference into it, InitField's ExternalRef lookup loads the
' matching operation into it, and AddNew stores records through it. Only inserts are supported;
' FindObject, Delete and Update report an error and return False.
Option Explicit On

Imports GSale.GDeclaration
Imports GData.GDeclaration
Imports GBasic.GDeclaration

Friend Class GWTSPaymentMoreInfo

	Implements GWTInterface

    ''' <summary>
    ''' Helper operation reused for every record. Its InternalRef holds the operation found for the
    ''' current record.
    ''' </summary>
    Private SO As GSale.GSOperation

    Public Sub New()

        SO = New GSale.GSOperation

    End Sub

    Public Function GetBaseId() As String Implements GWTInterface.GetBaseId

        GetBaseId = "GSale"

    End Function

    Public Function GetBaseType() As GBasic.GDeclaration.EDBDriverType Implements GWTInterface.GetBaseType

        GetBaseType = GBasic.GDeclaration.EDBDriverType.EDBDTDralavexDB

    End Function

    Public Function FindObject(ByRef O As Object) As Boolean Implements GWTInterface.FindObject

        GGlobal.GGIMPI.Error.InitWithString("Non implémenté", EErrorLevel.EELError, "GWTSPaymentMoreInfo", "GWTInterface_FindObject", "", "", 0, "")
        FindObject = False

    End Function

    Public Function IsDataOperationAllowed(ByRef DataOperation As GDeclaration.EDataOperation) As Boolean Implements GWTInterface.IsDataOperationAllowed

        IsDataOperationAllowed = (DataOperation = GDeclaration.EDataOperation.EDOInsert)

    End Function

    Public Function IsAllowed() As Boolean Implements GWTInterface.IsAllowed

        IsAllowed = True

    End Function

    Public Function CleanObject(ByRef O As Object) As Boolean Implements GWTInterface.CleanObject

        CleanObject = True

    End Function

    Public Function IsObjectValid(ByRef O As Object) As Boolean Implements GWTInterface.IsObjectValid

        IsObjectValid = GGlobal.Validator.IsSeasonStatusValid()

    End Function

    Public Function EndRun() As Boolean Implements GWTInterface.EndRun

        EndRun = True

    End Function

    Private Sub Class_Terminate_Renamed()

        SO = Nothing

    End Sub

    Public Function BeginTransaction() As Boolean Implements GWTInterface.BeginTransaction

        BeginTransaction = True

    End Function

    ''' <summary>
    ''' Same rollback as for sale operations: when not committed and the cash state file path is
    ''' known, it disconnects, waits 500 ms and deletes that file.
    ''' </summary>
    Public Function EndTransaction(ByRef commit As Boolean) As Boolean Implements GWTInterface.EndTransaction

        Dim File As GBasic.GBasicFile = New GBasic.GBasicFile
        Dim SCashStateFilePath As String = ""

        If (Not commit And GSaleGSLGlobal_definst.GSL.IsSCashStateConnected() AndAlso GSaleGSLGlobal_definst.GSL.GetSCashStateFilePath(SCashStateFilePath)) Then

            Call GSaleGSLGlobal_definst.GSL.DisconnectSCashState()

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
    ''' Needs a connected cash state. On success, copies the cashier's company and the cash state's
    ''' internal reference into the helper.
    ''' </summary>
    Public Function BeginExtract(ByRef Import As GImport) As Boolean Implements GWTInterface.BeginExtract

        BeginExtract = GSaleGSLGlobal_definst.GSL.IsSCashStateConnected()
        If (Not BeginExtract) Then

            GGlobal.GGIMPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrSCSNotConnected, True), EErrorLevel.EELError, "GWTSPaymentMoreInfo", "GWTInterface_BeginExtract", "", "", 0, "")

        End If
        If (BeginExtract) Then

            SO.CompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
            SO.SCashState_InternalRef.Value = GSaleGSLGlobal_definst.GSL.SCashState.InternalRef.Value

        End If

    End Function

    Public Function GetNewObject() As Object Implements GWTInterface.GetNewObject

        GetNewObject = New GSale.GSPaymentMoreInfo

    End Function

    Public Function AddNew(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.AddNew

        Dim CurRecord As GSale.GSPaymentMoreInfo = O

        ' The record is added through the helper operation, with True as second argument whatever
        ' GCommit holds.
        AddNew = SO.AddNewSPaymentMoreInfo(CurRecord, True)

    End Function

    Public Function Delete(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Delete

        GGlobal.GGIMPI.Error.InitWithString("Non implémenté", EErrorLevel.EELError, "GWTSPaymentMoreInfo", "GWTInterface_Delete", "", "", 0, "")
        Delete = False

    End Function

    Public Function Update(ByRef O As Object, ByRef GCommit As Boolean) As Boolean Implements GWTInterface.Update

        GGlobal.GGIMPI.Error.InitWithString("Non implémenté", EErrorLevel.EELError, "GWTSPaymentMoreInfo", "GWTInterface_Update", "", "", 0, "")
        Update = False

    End Function

    ''' <summary>
    ''' Clears the helper's InternalRef before a record's fields are read; the new record itself is
    ''' left as created.
    ''' </summary>
    Public Sub InitObject(ByRef O As Object) Implements GWTInterface.InitObject

        Dim SO As GSale.GSPaymentMoreInfo = O

        Me.SO.InternalRef = 0

    End Sub

    ''' <summary>
    ''' The local SO is the new payment info record, while Me.SO is the shared helper. Unlisted
    ''' columns are ignored and return True.
    ''' </summary>
    Public Function InitField(ByRef CurField As GColImp, ByRef O As Object) As Boolean Implements GWTInterface.InitField

        Dim SO As GSale.GSPaymentMoreInfo

        SO = O
        InitField = True
        Select Case CurField.RefInfo_Code
            Case GDeclaration.ERefInfoCode.ERI_SO_ExternalRef
                ' Finds the operation in the current cash state whose reference matches the column
                ' value, loading it into the helper.
                InitField = GSaleGSLGlobal_definst.GSL.FindSOperationFromRef(GSaleGSLGlobal_definst.GSL.SCashState, CurField.Value, Me.SO)
                If (Not InitField) Then

                    GGlobal.GGIMPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrObjNotFoundFromRef, True), EErrorLevel.EELError, "GWTSPaymentMoreInfo", "GWTInterface_InitField", "Ref=" & Me.SO.TicketLabel.Value, "", 0, "")

                End If
                If (InitField) Then

                    ' Links the record to the found operation through its internal reference.
                    SO.SOperation_InternalRef = Me.SO.InternalRef

                End If

            Case GDeclaration.ERefInfoCode.ERI_SMI_Code
                InitField = GWGlobal.SetFieldText(CurField, SO.Code, True)

            Case GDeclaration.ERefInfoCode.ERI_SMI_Info
                InitField = GWGlobal.SetFieldText(CurField, SO.Info, True)

        End Select

    End Function

End Class

' Asks the user for one value for an import column, as either a date or a string depending on the
' column's data type. Init must be called before the form loads: it keeps the column and the
' caller's cancel flag, and presets the flag to True. On load, captions are built, the controls
' for the data type are shown, a default value is filled in, and the input is validated. Every
' edit reruns UpdateContext, which enables OK only for valid input; OK clears the flag and writes
' the entered text back into the column.
Option Strict Off
Option Explicit On
Imports GBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmAskValue
    Inherits System.Windows.Forms.Form

    Private ColImp As GColImp
	''' <summary>
	''' Shared with the caller, who reads its Value after the form closes to learn whether the user
	''' confirmed.
	''' </summary>
	Private Canceled As GBBoolean

    Private Enum EfrmAskValue
        ETitle = 0
        EErrInvalidValue
    End Enum

    Public Sub Init(ByRef pColImp As GColImp, ByRef pCanceled As GBBoolean)
        ColImp = pColImp
        Canceled = pCanceled
        ' Preset to True so that closing by Cancel or by the window's close box both report a
        ' cancel.
        Canceled.Value = True
    End Sub

    '++ Event frmAskValue_Load
    '*** Frame in Load Event
    Private Sub frmAskValue_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        LoadMessage()
        InitForm()
        GetDefaultValue()
        UpdateContext()
    End Sub
    '-- frmAskValue_Load

    Private Sub LoadMessage()
        Dim MsgTitle As String

        ' The bracketed title suffix holds the line code and the column's order number, each
        ' preceded by its translated object name.
        MsgTitle = GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONLine, True) & " " & ColImp.Line_Code.Value & ", " & GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONColImp, True) & " " & ColImp.NumOrder
        Text = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmAskValue, EfrmAskValue.ETitle) & " [" & MsgTitle & "]"

        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EMsgOK)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EMsgCancel)

        lblValue.Text = GGlobal.MMsg.GetRefInfoLabel(ColImp.RefInfo.Code, True) & " :"
    End Sub

    '++ cmdCancel_Click
    '*** Click event procedure
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub
    '-- cmdCancel_Click

    '++ cmdOK_Click
    '*** Click event procedure
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' This is the only place the flag is cleared, so every other way of closing reports a
        ' cancel.
        Canceled.Value = False
        SetValue()
        Close()
    End Sub
    '-- cmdOK_Click

    '++ cmdChooseDate_Click
    '*** Click event procedure
    Private Sub cmdChooseDate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChooseDate.Click
        Dim aDate As New GBDate
        ' This local shadows the field, so cancelling the day picker does not touch the caller's
        ' flag.
        Dim Canceled As New GBBoolean

        ' The picker is bounded by the configured start and end dates, and its result is used only
        ' if it was not cancelled.
        GUIGUIGlobal_definst.GU.ShowDay(GDataGDGlobal_definst.GD.GDConfig.StartDate, GDataGDGlobal_definst.GD.GDConfig.EndDate, aDate, Canceled)
        If Canceled.Value Then Exit Sub

        mskDate.Text = aDate.DateFormatString
    End Sub
    '-- cmdChooseDate_Click

    '++ UpdateContext
    '*** Trace et controle du formulaire
    Private Sub UpdateContext()
        Dim aDate As New GBDate
        Dim EnabledOK As Boolean

        EnabledOK = True

        ' Reset on every pass so an earlier out-of-season message does not stay after the date
        ' changes.
        lblErrStatus.Text = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmAskValue, EfrmAskValue.EErrInvalidValue)

        ' Data types other than string and date leave OK enabled.
        Select Case ColImp.RefInfo.DataType
            Case GKRefInfo.ERefInfoDatatype.ERIString
                EnabledOK = EnabledOK And (txtText.Text <> "")
            Case GKRefInfo.ERefInfoDatatype.ERIDate
                EnabledOK = EnabledOK And GUIGUIGlobal_definst.GU.IsDateFieldValid(mskDate.Text)

                ' CDate runs only after the field has passed the validity check, and a creation
                ' date must also fall within the configured start and end dates, bounds included.
                If EnabledOK And ColImp.RefInfo.Code = GDeclaration.ERefInfoCode.ERICreationDate Then
                    aDate.Value = CDate(mskDate.Text)
                    EnabledOK = EnabledOK And aDate.IsSupOrEgalTo(GDataGDGlobal_definst.GD.GDConfig.StartDate)
                    EnabledOK = EnabledOK And aDate.IsInfOrEgalTo(GDataGDGlobal_definst.GD.GDConfig.EndDate)

                    If Not EnabledOK Then
                        lblErrStatus.Text = GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.EErrGlobal.EGEErrDateOutOfSeason, True)
                    End If
                End If
        End Select

        lblErrStatus.Visible = Not EnabledOK
        cmdOK.Enabled = EnabledOK
    End Sub
    '-- UpdateContext

    '++ InitForm
    '*** Initialisation des donnees du formulaire
    Private Sub InitForm()
        ' For any other data type, both the date frame and the text controls are hidden.
        fraDate.Visible = (ColImp.RefInfo.DataType = GKRefInfo.ERefInfoDatatype.ERIDate)
        txtText.Visible = (ColImp.RefInfo.DataType = GKRefInfo.ERefInfoDatatype.ERIString)
        GcmbText.Visible = (ColImp.RefInfo.DataType = GKRefInfo.ERefInfoDatatype.ERIString)

        If ColImp.RefInfo.DataType = GKRefInfo.ERefInfoDatatype.ERIDate Then
            ' At 15 twips per pixel (96 DPI), 2400 twips is 160 pixels and 585 twips is 39 pixels.
            lblErrStatus.Left = VB6.TwipsToPixelsX(2400)
            lblErrStatus.Top = VB6.TwipsToPixelsY(585)
        End If
    End Sub
    '-- InitForm

    '++ GetDefaultValue
    '*** Recuperation de la valeur par defaut
    Private Sub GetDefaultValue()
        Dim aDate As New GBDate
        Dim CR As Boolean
        Dim SQL As String
        Dim Obj As Object
        Dim vColImp As New GColImp

        Obj = Nothing

        Select Case ColImp.RefInfo.DataType
            Case GKRefInfo.ERefInfoDatatype.ERIDate
                ' With no default, CR stays True and the mask shows a fresh GBDate. With a
                ' default, SetFieldDate's result decides whether it is shown.
                CR = True

                If ColImp.DefaultValue.Value <> "" Then
                    vColImp.Value.Value = ColImp.DefaultValue.Value
                    CR = GWGlobal.SetFieldDate(vColImp, aDate)
                End If

                If CR Then mskDate.Text = aDate.DateFormatString

            Case GKRefInfo.ERefInfoDatatype.ERIString
                ' A non-empty list query switches from the free text box to the combo, which binds
                ' the code column, displays the label column and preselects the default code.
                SQL = GGlobal.MRefInfo.GetListQuery(ColImp.RefInfo.Code, Obj)
                GcmbText.Visible = (SQL <> "")
                txtText.Visible = (SQL = "")

                If SQL <> "" Then
                    GcmbText.DSN = Obj.DSN
                    GcmbText.SQL = SQL
                    GcmbText.BoundColumn = "SCode"
                    GcmbText.ListField = "SLabel"
                    GcmbText.BoundText = ColImp.DefaultValue.Value
                End If
        End Select
    End Sub
    '-- GetDefaultValue

    '++ SetValue
    '*** Affectation de la valeur dans la ColImp
    Private Sub SetValue()
        Select Case ColImp.RefInfo.DataType
            Case GKRefInfo.ERefInfoDatatype.ERIDate
                ColImp.Value.Value = mskDate.Text
            Case GKRefInfo.ERefInfoDatatype.ERIString
                ' The string is always read from txtText, even when the combo is shown, because
                ' GcmbText_Change copies the bound code into it.
                ColImp.Value.Value = txtText.Text
        End Select
    End Sub
    '-- SetValue

    '++ frmAskValue_Closed
    '*** Closed Event
    Private Sub frmAskValue_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        ' Releases the caller's objects once the form is closed.
        ColImp = Nothing
        Canceled = Nothing

        ' Errors while closing the combo's connection are ignored so that closing the form always
        ' completes.
        On Error Resume Next
        GcmbText.GConnectClose()
        On Error GoTo 0
    End Sub
    '-- frmAskValue_Closed

    Private Sub GcmbText_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbText.Change
        ' Mirrors the selected code into txtText, which is the field SetValue and UpdateContext
        ' read.
        txtText.Text = GcmbText.BoundText
        UpdateContext()
    End Sub

    Private Sub mskDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDate.Change
        UpdateContext()
    End Sub

    Private Sub txtText_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtText.TextChanged
        UpdateContext()
    End Sub
End Class

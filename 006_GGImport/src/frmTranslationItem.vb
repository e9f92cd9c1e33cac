' Shows a dialog for editing one translation item: a source value and the value it translates to,
' for the reference field described by RefInfo. Init must run before the form loads, because Load
' reads TranslationItem and RefInfo right away. LoadValTrans picks one editor for the translated
' value from the field's type or code: a fixed list combo, a numeric box, a query-bound combo or a
' plain text box. Each editor copies its choice into txtValTrans, and OK writes that text back to
' the item. Next works like OK but also sets LoopItem so the caller can open a fresh dialog.
Option Strict Off
Option Explicit On

Imports GBasic
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmTranslationItem
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The item being edited, set by Init and written to only by cmdOK_Click.
    ''' </summary>
    Private TranslationItem As GTranslationItem
    ''' <summary>
    ''' Shared flag owned by the caller; set to True only by the Next button.
    ''' </summary>
    Private LoopItem As GBBoolean
    Private RefInfo As GRefInfo
    ''' <summary>
    ''' True when the item has no company code yet, which means a new item is being created.
    ''' </summary>
    Private GCreate As Boolean
    ''' <summary>
    ''' Set by every editor's change event; OK uses it to decide whether to write back.
    ''' </summary>
    Private Modify As Boolean
    ''' <summary>
    ''' Holds one GColItem per cmbValTrans entry, in the same order, keyed by the stored code.
    ''' </summary>
    Private EnumList As Collection

    Public Sub LoadMessage()
        Me.Text = MMsg.GetSingleObjectName(EObjectName.EONTranslation, True)
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EMOK)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EMCancel)
        cmdNext.Text = MMsg.GetGlobalMessage(EGlobalMessage.EGMNext, False) & " >"
        lblVal.Text = MMsg.GetGlobalMessage(EGlobalMessage.EGMTransVal, False)
        lblValTrans.Text = MMsg.GetGlobalMessage(EGlobalMessage.EGMTransValTrans, False)
    End Sub

    Private Sub frmTranslationItem_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' A failure to move focus is ignored.
        On Error Resume Next

        cmdOK.Focus()
    End Sub

    Private Sub frmTranslationItem_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' An empty company code marks a new item; cmdOK_Click fills it in when saving.
        GCreate = TranslationItem.CompanyCode.Value = ""

        LoadValTrans()
        txtVal.Text = TranslationItem.Val.Value

        ' Long product codes allow 7 characters in the bound combo, otherwise 5.
        If GDataGDGlobal_definst.GD.IsLongProductCode = True Then
            GcmbValTrans.MaxLength = 7
        Else
            GcmbValTrans.MaxLength = 5
        End If
        ' Every editor is seeded from the stored value, but only the one LoadValTrans made visible
        ' is shown.
        GcmbValTrans.BoundText = TranslationItem.ValTrans.Value
        txtValTrans.Text = TranslationItem.ValTrans.Value

        GNumValTrans.Text = TranslationItem.ValTrans.Value

        ' Must follow LoadValTrans, which fills EnumList.
        LoadcmbValTrans()

        cmdNext.Visible = GCreate
        txtVal.Visible = UCase(TranslationItem.Val.Value) <> UCase("<DEFAULT>")

        If GCreate = False Then
            ' Converts to twips, moves the button left by 1000 twips and converts back to pixels.
            ' At 15 twips per pixel that is about 67 pixels, into the space of the hidden Next
            ' button.
            cmdCancel.Left = CInt(TwipsToPixelsX(PixelsToTwipsX(cmdCancel.Left) - 1000))
        End If

        ' The "<DEFAULT>" entry is matched without regard to case, and a label stands in for the
        ' hidden source text box.
        If UCase(txtVal.Text) = UCase("<DEFAULT>") Then
            lblDefaultVal.Text = MMsg.GetGlobalMessage(EGlobalMessage.EGMOtherValue, True)
        End If

        LoadMessage()

        ' Setting the editors above fires their change handlers, which set Modify. Resetting it
        ' here means an untouched item is not treated as changed.
        Modify = False
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Fills the list combo or chooses another editor. Boolean stores 1 or 0, gender stores M or F,
    ''' and both start with a blank entry. Sale card and account types list the codes of their
    ''' message groups.
    ''' </summary>
    Private Sub LoadValTrans()
        Dim Found As Boolean
        Dim MEnum As New GMessage
        Dim pRec As Object
        Dim Key As String
        Dim Value As String
        Dim ListQuery As String
        pRec = Nothing
        EnumList = New Collection

        Call cmbValTrans.Items.Clear()

        If RefInfo.DataType = EFieldType.EFTBoolean Then
            Key = ""
            Value = ""
            cmbValTrans_AddItem(Key, Value)

            Key = CStr(1)
            Value = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EMTrue))
            cmbValTrans_AddItem(Key, Value)

            Key = CStr(0)
            Value = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EMFalse))
            cmbValTrans_AddItem(Key, Value)

            cmbValTrans.Visible = True
        ElseIf RefInfo.Code = ERefInfoCode.ERIGender Then

            Value = ""
            Key = ""
            cmbValTrans_AddItem(Value, Key)

            Key = "M"
            Value = MMsg.GetGlobalMessage(EGlobalMessage.EGMMan, False)
            cmbValTrans_AddItem(Key, Value)

            Value = "F"
            ' Arguments are positional, so "F" becomes the key and the localized label becomes the
            ' shown text.
            Key = MMsg.GetGlobalMessage(EGlobalMessage.EGMWoman, False)
            cmbValTrans_AddItem(Value, Key)


            cmbValTrans.Visible = True
        ElseIf RefInfo.Code = ERefInfoCode.ERISaleCardType Then

            Found = MMessage.FindFirstMessage(EMessageGroup.EMGSaleCards, MEnum)

            Do While Found = True
                Key = CStr(MEnum.Code)
                Value = MEnum.Message
                cmbValTrans_AddItem(Key, Value)
                Found = MMessage.FindNextMessage(MEnum)
            Loop
            cmbValTrans.Visible = True
        ElseIf RefInfo.Code = ERefInfoCode.ERIAccountType Then
            Found = GDataGDGlobal_definst.GD.MMessage.FindFirstMessage(60, MEnum)

            Do While Found = True
                Key = CStr(MEnum.Code)
                Value = MEnum.Message
                cmbValTrans_AddItem(Key, Value)
                Found = GDataGDGlobal_definst.GD.MMessage.FindNextMessage(MEnum)
            Loop
            cmbValTrans.Visible = True

        ElseIf RefInfo.DataType = EFieldType.EFTMoney Then
            GNumValTrans.Visible = True
            ' Money uses only the numeric box, so the other editors stay hidden.
            Exit Sub
        Else

            ' A non-empty query binds the data combo to its SCode/SLabel columns. With no query,
            ' free text entry is used instead.
            ListQuery = MRefInfo.GetListQuery(RefInfo.Code, pRec)
            If ListQuery <> "" Then
                GcmbValTrans.DSN = pRec.DSN
                GcmbValTrans.SQL = ListQuery
                GcmbValTrans.BoundColumn = "SCode"
                GcmbValTrans.ListField = "SLabel"

                GcmbValTrans.Visible = True
            Else
                txtValTrans.Visible = True
            End If

        End If
    End Sub


    ''' <summary>
    ''' Keeps EnumList and the combo's items in step so a combo index can find its key. A repeated
    ''' key makes Collection.Add raise an error.
    ''' </summary>
    Private Sub cmbValTrans_AddItem(ByRef Key As String, ByRef Value As String)
        Dim StringItem As GBString
        Dim EnumItem As New GColItem

        StringItem = New GBString
        StringItem.Value = Value
        EnumItem.Init(StringItem, Key)
        EnumList.Add(EnumItem, Key)
        cmbValTrans.Items.Add(Value)
    End Sub


    Public Sub Init(ByRef pTranslationItem As GTranslationItem, ByRef pRefInfo As GRefInfo, ByRef pLoopItem As GBBoolean)
        TranslationItem = pTranslationItem
        RefInfo = pRefInfo
        LoopItem = pLoopItem
    End Sub

    Private Sub cmbValTrans_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbValTrans.SelectedIndexChanged
        Dim EnumItem As GColItem

        ' Combo indexes start at 0 and Collection indexes start at 1, hence the +1.
        EnumItem = EnumList.Item(cmbValTrans.SelectedIndex + 1)
        txtValTrans.Text = EnumItem.Key
        Modify = True
        UpdateContext()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
        ' Only acts when the input is valid, the same rule that enables OK.
        If cmdNext.Enabled = True Then
            LoopItem.Value = True
            cmdOK_Click(cmdOK, New System.EventArgs())
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' A new item is always saved, even if nothing was changed, so it gets its company code.
        If Modify Or GCreate Then
            TranslationItem.Modified = True
            If UCase(txtVal.Text) = UCase("<DEFAULT>") Then
                ' Stores the default marker in its canonical upper case whatever the user typed.
                txtVal.Text = "<DEFAULT>"
            End If
            TranslationItem.CompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
            TranslationItem.Val.Value = txtVal.Text
            TranslationItem.ValTrans.Value = txtValTrans.Text
        End If
        Modify = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selects the combo entry whose key equals the stored value. With no match, nothing is
    ''' selected.
    ''' </summary>
    Private Sub LoadcmbValTrans()
        Dim i As Short
        Dim EnumItem As GColItem

        For i = 1 To EnumList.Count
            EnumItem = CType(EnumList.Item(i), GColItem)
            If TranslationItem.ValTrans.Value = EnumItem.Key Then
                cmbValTrans.SelectedIndex = i - 1
                Exit For
            End If
        Next i
    End Sub

    Private Sub frmTranslationItem_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        TranslationItem = Nothing
        LoopItem = Nothing
        RefInfo = Nothing
        EnumList = Nothing
        ' Placed after the references are cleared, so it only silences errors from closing the
        ' bound combo's connection.
        On Error Resume Next
        GcmbValTrans.GConnectClose()
    End Sub

    Public Sub UpdateContext()
        Dim Valid As Boolean

        Valid = True
        ' The only check is a non-empty source value. A "<DEFAULT>" item passes because its hidden
        ' text box still holds the marker.
        Valid = Valid And GUIGUIGlobal_definst.GU.IsFieldValid(txtVal.Text <> "", lblVal)

        ' OK and Next are always enabled or disabled together.
        cmdOK.Enabled = Valid
        cmdNext.Enabled = Valid
    End Sub

    Private Sub GcmbValTrans_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbValTrans.Change
        txtValTrans.Text = GcmbValTrans.BoundText
        Modify = True
        UpdateContext()
    End Sub

    Private Sub GNumValTrans_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumValTrans.Change
        txtValTrans.Text = GNumValTrans.Text
        Modify = True
        UpdateContext()
    End Sub

    Private Sub txtVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtVal.TextChanged
        Modify = True
        UpdateContext()
    End Sub

    Private Sub txtValTrans_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtValTrans.TextChanged
        Modify = True
        UpdateContext()
    End Sub
End Class

' Implements a dialog for choosing one reference-info entry from a list and writing the choice
' back into a caller-supplied object. The dialog offers three tabs over the same list: every
' label, the labels of one domain (the label text before "-"), and the labels of one data type.
' The field RI holds the current pick and is shared by all tabs: each list's selection handler
' sets it, and each tab switch reselects it on the new tab. Init must run before the form loads,
' and the load order is fixed. While frmLoaded is False, button enabling and tab syncing are held
' back.
Option Strict Off
Option Explicit On
Imports GGImport
Imports Microsoft.VisualBasic.Compatibility.VB6
Namespace Global.BrabeRo
Friend Class frmRefInfoList
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Target object supplied through Init; OK writes the chosen code and label into it.
	''' </summary>
	Private RefInfo As GRefInfo
	''' <summary>
	''' Full source list, 1-based. lstAlpha shows it in the same order, so list index j maps to
	''' Item(j + 1).
	''' </summary>
	Private AlphaRefInfos As GCollectionGRefInfo
	''' <summary>
	''' Current pick, shared by every tab, the comment labels and the OK button.
	''' </summary>
	Private RI As GRefInfo

	''' <summary>
	''' Subsets rebuilt each time a type or domain is selected. They stay index-aligned with
	''' lstRefInfoTypes and lstRefInfoDomains.
	''' </summary>
	Private TypesRefInfos As GCollectionGRefInfo
	Private DomainsRefInfos As GCollectionGRefInfo


	''' <summary>
	''' Tab page indexes, matched against SSTab.SelectedIndex.
	''' </summary>
	Private Const TABDOMAINS As Short = 0
	Private Const TABTYPES As Short = 1
	Private Const TABALPHA As Short = 2

	Private frmLoaded As Boolean
	''' <summary>
	''' Message identifiers for this form's captions, looked up in the form's message domain.
	''' </summary>
	Private Enum EfrmRefInfoList
		EtabAlpha = 1
		EtabTypes = 2
		EcmdSearch = 3
		ElblSearch = 4
		EtabDomains = 5
		ENoDomain = 6
		ETitle = 7
	End Enum
	''' <summary>
	''' Stores references only. Nothing is loaded until the form's Load event fires.
	''' </summary>
	Public Sub Init(ByRef RefInfo As GRefInfo, ByRef pList As GCollectionGRefInfo)
		Me.RefInfo = RefInfo
		AlphaRefInfos = pList
	End Sub
	Private Sub LoadMessage()
		Text = MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmRefInfoList, EfrmRefInfoList.ETitle)
		' Page 1 is the types tab (TABTYPES).
		SSTab.TabPages(1).Text = MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmRefInfoList, EfrmRefInfoList.EtabTypes)
		SSTab.TabPages(TABDOMAINS).Text = MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmRefInfoList, EfrmRefInfoList.EtabDomains)
		SSTab.TabPages(TABALPHA).Text = MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmRefInfoList, EfrmRefInfoList.EtabAlpha)
		cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.eButtonOK)
		cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.eButtonCancel)
		cmdSearch.Text = MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmRefInfoList, EfrmRefInfoList.EcmdSearch)
		lblSearch.Text = MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmRefInfoList, EfrmRefInfoList.ElblSearch)
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Close()
	End Sub
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' Copies the pick into the caller's object by code lookup, then overwrites its label with
		' the listed label.
		RefInfo.Find(RI.Code)
		RefInfo.Label = RI.Label
		Close()
	End Sub

	''' <summary>
	''' The order matters. Selecting in lstAlpha fires its handler, and LoadLstDomains also assigns
	''' RI. That gives RI a value before lstTypes' selection handler reads RI.Code in
	''' LoadRefInfoTypes.
	''' </summary>
	Private Sub frmRefInfoList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		frmLoaded = False
		LoadMessage()
		LoadLstAlpha()
		LoadLstDomains()
		LoadLstTypes()
		LoadRefInfoDomains()
		frmLoaded = True
		UpdateContext()
	End Sub

	''' <summary>
	''' Fills the type list from the data-type message group in message order. The list index is
	''' then compared with DataType, so message order must follow the DataType numbering. Selecting
	''' index 0 fires lstTypes_SelectedIndexChanged.
	''' </summary>
	Private Sub LoadLstTypes()
		Dim t As GBasic.GMessage
		Dim b As Boolean

		lstTypes.Items.Clear()
		t = New GBasic.GMessage
		b = MMessage.FindFirstMessage(EGGIMPDomain.EGGIMPDDataType, t)
		Do While b = True
			lstTypes.Items.Add(t.Message)
			b = MMessage.FindNextMessage(t)
		Loop
		lstTypes.SetSelected(0, True)
	End Sub

	''' <summary>
	''' Builds the domain list with a leading "no domain" entry. A name is added only when it
	''' differs from the previous label's domain, so repeats collapse only when adjacent. When the
	''' entry matching RefInfo is reached, the last list entry is its domain. Example: "A - x", "A -
	''' y", "B - z" with RefInfo at "B - z" gives [none, A, B] and selection 2. No label lacks a
	''' domain, so "none" is removed and the selection becomes 1.
	''' </summary>
	Private Sub LoadLstDomains()
		Dim j As Short
		Dim ItemSelection As Short
		Dim DomainName As String
		Dim PreviousDomain As String
		Dim i As Short
		Dim PreviousSelection As Short
		Dim NoDomain As Boolean

		PreviousDomain = ""
		DomainsRefInfos = New GCollectionGRefInfo
		lstDomains.Items.Clear()
		lstDomains.Items.Add(MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmRefInfoList, EfrmRefInfoList.ENoDomain))
		For j = 1 To AlphaRefInfos.Count
			DomainName = GetDomain(AlphaRefInfos.Item(j).Label)
			NoDomain = (NoDomain Or (DomainName = ""))
			If DomainName <> PreviousDomain And DomainName <> "" Then
				lstDomains.Items.Add(DomainName)
			End If
			If AlphaRefInfos.Item(j).Code = RefInfo.Code Then
				PreviousSelection = CShort(IIf((DomainName = ""), 0, lstDomains.Items.Count - 1))
				RI = AlphaRefInfos.Item(j)
			End If
			PreviousDomain = DomainName
		Next 
		If Not NoDomain Then
			lstDomains.Items.RemoveAt(0)
			PreviousSelection = PreviousSelection - 1
		End If
		lstDomains.SetSelected(PreviousSelection, True)
	End Sub

	''' <summary>
	''' The list index is 0-based and the collection is 1-based, hence + 1.
	''' </summary>
	Private Sub lstAlpha_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstAlpha.SelectedIndexChanged
		RI = AlphaRefInfos.Item(lstAlpha.SelectedIndex + 1)
		RefreshRefInfoCommnent()
	End Sub

	Private Sub lstRefInfoDomains_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstRefInfoDomains.SelectedIndexChanged
		RI = DomainsRefInfos.Item(lstRefInfoDomains.SelectedIndex + 1)
		RefreshRefInfoCommnent()
	End Sub

	Private Sub lstRefInfoTypes_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstRefInfoTypes.SelectedIndexChanged
		RI = TypesRefInfos.Item(lstRefInfoTypes.SelectedIndex + 1)
		RefreshRefInfoCommnent()
	End Sub

	Private Sub lstAlpha_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstAlpha.DoubleClick
		' Double-click acts as OK, but only when OK is enabled.
		If cmdOK.Enabled Then
			cmdOK_Click(cmdOK, New System.EventArgs())
		End If
	End Sub

	Private Sub lstRefInfoTypes_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstRefInfoTypes.DoubleClick
		If cmdOK.Enabled Then
			cmdOK_Click(cmdOK, New System.EventArgs())
		End If
	End Sub

	Private Sub lstRefInfoDomains_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstRefInfoDomains.DoubleClick
		If cmdOK.Enabled Then
			cmdOK_Click(cmdOK, New System.EventArgs())
		End If
	End Sub

	''' <summary>
	''' Shows the entries of the chosen domain. UpdateContext does nothing until loading ends.
	''' </summary>
	Private Sub lstDomains_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstDomains.SelectedIndexChanged
		LoadRefInfoDomains()
		UpdateContext()
	End Sub

	Private Sub lstTypes_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstTypes.SelectedIndexChanged
		LoadRefInfoTypes()
		UpdateContext()
	End Sub

	''' <summary>
	''' Keeps entries whose DataType equals the selected type index. If RI is not among them,
	''' CurrentSelection stays 0, and selecting the first entry fires the handler that replaces RI.
	''' </summary>
	Private Sub LoadRefInfoTypes()
		Dim j As Short
		Dim CurrentSelection As Short
		Dim CurrentType As Short

		CurrentType = CShort(lstTypes.SelectedIndex)
		lstRefInfoTypes.Items.Clear()
		TypesRefInfos = New GCollectionGRefInfo
		For j = 1 To AlphaRefInfos.Count
			If AlphaRefInfos.Item(j).DataType = CurrentType Then
				lstRefInfoTypes.Items.Add(AlphaRefInfos.Item(j).Label)
				TypesRefInfos.Add(AlphaRefInfos.Item(j))
				If AlphaRefInfos.Item(j).Code = RI.Code Then
					CurrentSelection = lstRefInfoTypes.Items.Count - 1
				End If
			End If
		Next 
		If lstRefInfoTypes.Items.Count > 0 Then
			lstRefInfoTypes.SetSelected(CurrentSelection, True)
		End If
	End Sub

	''' <summary>
	''' Reselects RI on the newly shown tab. The type and domain handlers are called directly
	''' because SetSelected raises SelectedIndexChanged only when the index actually changes.
	''' </summary>
	Private Sub SSTab_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab.SelectedIndexChanged
		Static Pt As Short = SSTab.SelectedIndex
		Dim j As Short
		Dim DomainName As String

		If frmLoaded Then
			Select Case SSTab.SelectedIndex
				Case TABTYPES
					lstTypes.SetSelected(RI.DataType, True)
					lstTypes_SelectedIndexChanged(lstTypes, New System.EventArgs())
				Case TABALPHA
					For j = 0 To lstAlpha.Items.Count
						If GetItemString(lstAlpha, j) = RI.Label Then
							lstAlpha.SetSelected(j, True)
							Exit For
						End If
					Next 
				Case TABDOMAINS
					DomainName = GetDomain(RI.Label)
					Select Case DomainName
						Case ""
							lstDomains.SetSelected(0, True)
						Case Else
							For j = 0 To lstDomains.Items.Count - 1
								If GetItemString(lstDomains, j) = DomainName Then
									lstDomains.SetSelected(j, True)
									Exit For
								End If
							Next 
					End Select
					lstDomains_SelectedIndexChanged(lstDomains, New System.EventArgs())
			End Select
			UpdateContext()
			Pt = SSTab.SelectedIndex()
		End If
	End Sub

	''' <summary>
	''' OK and Search are enabled only when the active tab's list has items. On the domains tab the
	''' domain list is counted, not its entries.
	''' </summary>
	Private Sub UpdateContext()
		Dim Count As Short

		If frmLoaded Then
			Select Case SSTab.SelectedIndex
				Case TABTYPES
					Count = lstRefInfoTypes.Items.Count
				Case TABDOMAINS
					Count = lstDomains.Items.Count
				Case TABALPHA
					Count = lstAlpha.Items.Count
			End Select
			cmdOK.Enabled = Count > 0
			cmdSearch.Enabled = Count > 0
		End If
	End Sub

	''' <summary>
	''' Case-insensitive substring search that starts after the current selection and wraps around,
	''' with t counting at most two passes. Example: 5 items, index 3 selected, match at 1. Pass 1
	''' checks 4 and fails; pass 2 restarts from 0 and selects 1. When the last item is selected,
	''' the search starts directly from the top.
	''' </summary>
	Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearch.Click
		Dim lst As System.Windows.Forms.ListBox
		Dim first, j As Short
		Dim t As Byte
		Dim Found As Boolean

		If txtSearch.Text <> "" Then
			lst = Nothing
			Select Case SSTab.SelectedIndex
				Case TABTYPES
					lst = lstRefInfoTypes
				Case TABDOMAINS
					lst = lstRefInfoDomains
				Case TABALPHA
					lst = lstAlpha
			End Select
			first = lst.SelectedIndex
			If first = (lst.Items.Count - 1) Then
				first = -1
			End If
			Do
				For j = first + 1 To lst.Items.Count - 1
					If (InStr(1, GetItemString(lst, j), txtSearch.Text, CompareMethod.Text) <> 0) Then
						Found = True
						lst.SetSelected(j, True)
						Exit For
					End If
				Next 
				t = t + 1
				If Not Found Then
					first = -1
				End If
			Loop Until Found Or t = 2
		End If
	End Sub

	Private Sub txtSearch_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSearch.TextChanged
		UpdateContext()
	End Sub

	''' <summary>
	''' Makes Search the default button while typing, if the active list has items.
	''' </summary>
	Private Sub txtSearch_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtSearch.Enter
		UpdateContext()
		If cmdSearch.Enabled Then
			SetDefault(cmdSearch, True)
		End If
	End Sub

	''' <summary>
	''' Fetches the comment keyed by RI.Code and shows it on all three tabs, so whichever tab is
	''' visible is current.
	''' </summary>
	Private Sub RefreshRefInfoCommnent()
		Dim msg As String

		msg = MMessage.FindMessage(EGGIMPDomain.EGGIMPDRefInfoComment, RI.Code)
		lblRefInfoCommentTypes.Text = msg
		lblRefInfoCommentDomains.Text = msg
		lblRefInfoCommentAlpha.Text = msg
	End Sub

	''' <summary>
	''' "Finance - Rate" yields "Finance". When Separate leaves the second part empty, the label has
	''' no domain and "" is returned.
	''' </summary>
	Private Function GetDomain(ByRef Label As String) As String
		Dim La, Lb As String

		La = ""
		Lb = ""
		With New GBasic.GBString
			.Value = Label
			.Separate("-", La, Lb, CompareMethod.Binary)
		End With
		GetDomain = IIf(Lb = "", "", Trim(La))
	End Function

	''' <summary>
	''' Index 0 stands for "no domain" only when it is that entry. Labels without a domain match it;
	''' any other index matches by name. The selection follows RI, falling back to the first entry.
	''' </summary>
	Private Sub LoadRefInfoDomains()
		Dim j As Short
		Dim CurrentSelection As Short
		Dim DomainName As String

		lstRefInfoDomains.Items.Clear()
		DomainsRefInfos = New GCollectionGRefInfo
		For j = 1 To AlphaRefInfos.Count
			DomainName = GetDomain(AlphaRefInfos.Item(j).Label)
			If (lstDomains.SelectedIndex = 0 And DomainName = "") Or (DomainName = GetItemString(lstDomains, lstDomains.SelectedIndex)) Then
				lstRefInfoDomains.Items.Add(AlphaRefInfos.Item(j).Label)
				DomainsRefInfos.Add(AlphaRefInfos.Item(j))
				If AlphaRefInfos.Item(j).Code = RI.Code Then
					CurrentSelection = lstRefInfoDomains.Items.Count - 1
				End If
			End If
		Next 
		If lstRefInfoDomains.Items.Count > 0 Then
			lstRefInfoDomains.SetSelected(CurrentSelection, True)
		End If
	End Sub

	''' <summary>
	''' Lists every label, then selects the one whose code matches RefInfo. The resulting
	''' SelectedIndexChanged sets RI.
	''' </summary>
	Private Sub LoadLstAlpha()
		Dim j As Short

		lstAlpha.Items.Clear()
		For j = 1 To AlphaRefInfos.Count
			lstAlpha.Items.Add(AlphaRefInfos.Item(j).Label)
		Next 
		For j = 0 To lstAlpha.Items.Count - 1
			If AlphaRefInfos.Item(j + 1).Code = RefInfo.Code Then
				Dim RI As GRefInfo = AlphaRefInfos.Item(j + 1)
				lstAlpha.SetSelected(j, True)
				Exit For
			End If
		Next 
	End Sub
End Class
End Namespace

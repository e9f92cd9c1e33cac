' Reads the handshake permissions attached to a data carrier, turns each one into a
' GPermissionHSH2 view, and blocks or unblocks whole carriers or single permissions. The three
' read entry points differ only in where they get the UTID, the coding and the carrier id: a chip
' descriptor, a 22-character barcode or a carrier id string. All three end in FindPermission.
' FindPermission first asks the shared GGlobal.GGSDHS2 object to load the permissions for the
' UTID, then walks that loaded set with GetFirstPermission and GetNextPermission, so the load must
' come before the walk. The block and unblock methods wrap the Boolean returned by GGSDHS2 in a
' ValidationView.
Option Strict On
Option Explicit On

Imports GSDControl
Imports GKDLibCS.Coding
Imports GHandShake
Imports GBasic
Imports GData

Friend Class GMPermission

    Private m_AC As GAccessControlHSH2

    Public Sub New(ByVal AccessControl As GAccessControlHSH2)
        'Contractualisation du constructeur
        m_AC = AccessControl
    End Sub

    ''' <summary>
    ''' The coding comes from the chip type in the descriptor, and the UTID comes from the chip type
    ''' and the serial number. ControlId is 0, so the issuer label built in FindPermission carries
    ''' no control id suffix.
    ''' </summary>
    Public Function ReadPermissionKC(ByVal CompanyCode As String, ByVal DataCarrier As GKDLibCS.RFDataCarrier) As GSDControl.PermissionResponseView
        Dim ChipId As Byte = DataCarrier.Descriptor.ChipId
        Dim Utid As String = GHandShake.GGlobal.MakeUTID(CType(ChipId, GDevice.GDeclaration.EChipType), DataCarrier.Descriptor.SerialNumber.ToString)
        Dim Codage As GHandShake.GGlobal.EACHS2Coding = GHandShake.GGlobal.MakeCoding(CType(ChipId, GDevice.GDeclaration.EChipType))

        Return FindPermission(CompanyCode, 0, Codage, Utid, New DataCarrierIdView(DataCarrier.Descriptor))
    End Function

    ''' <summary>
    ''' Returns early with RequestStatus False and no permissions when the barcode is not exactly 22
    ''' characters or when its issuer id is not 6. Len gives 0 for Nothing, so a missing barcode
    ''' also fails. SerialNumber is assigned only once both checks pass, so on failure the caller's
    ''' value is left as it was.
    ''' </summary>
    Public Function ReadPermissionBarCode(ByVal CompanyCode As String, ByVal BarCodeData As String, ByRef SerialNumber As DataCarrierIdView) As PermissionResponseView
        Dim ResponseView As New GSDControl.PermissionResponseView

        ResponseView.RequestStatus = New GSDControl.ValidationView(False)
        If Len(BarCodeData) <> 22 Then
            Return ResponseView
        End If

        Dim bm_HS2 As GKDLibCS.Coding.Handshake.bm_HS2 = GKDLibCS.Coding.Handshake.bm_HS2.FromBarcodeString(BarCodeData)
        If bm_HS2.IssuerID <> 6 Then
            Return ResponseView
        End If

        Dim Utid As String = GHandShake.GGlobal.MakeUTIDBarCode(CType(bm_HS2.CashDeskID, Integer), bm_HS2.TicketID)
        ' Barcode carriers are recorded as SWISSPASS chips whose serial number is built from the
        ' cash desk and ticket ids. The barcode's company id becomes the ControlId shown in the
        ' issuer label.
        SerialNumber = New DataCarrierIdView(GDevice.GDeclaration.EChipType.SWISSPASS, GHandShake.GGlobal.MakeSerialNumberBarCode(CType(bm_HS2.CashDeskID, Integer), bm_HS2.TicketID))
        Return FindPermission(CompanyCode, bm_HS2.CompanyID, GAccessControlHSH2.MakeCodingBarCode(), Utid, SerialNumber)
    End Function

    ''' <summary>
    ''' Works like ReadPermissionKC, but the UTID, the coding and the carrier id all come from a
    ''' carrier id string.
    ''' </summary>
    Public Function GetPermissions(ByVal CompanyCode As String, ByVal datacarrierId As String) As PermissionResponseView
        Dim Utid As String = GHandShake.GGlobal.MakeUTID(datacarrierId)
        Dim Codage As GHandShake.GGlobal.EACHS2Coding = GHandShake.GGlobal.MakeCoding(datacarrierId)

        Return FindPermission(CompanyCode, 0, Codage, Utid, New DataCarrierIdView(datacarrierId))
    End Function


    ''' <summary>
    ''' When GetAllPermissions reports failure, that status is returned with Permissions left unset.
    ''' Otherwise each permission of the loaded set becomes one view, in the order GetNextPermission
    ''' yields them. Each view starts with the default label and gets a real one only when its
    ''' ticket is found locally.
    ''' </summary>
    Private Function FindPermission(ByVal CompanyCode As String,
                                    ByVal ControlId As Integer,
                                    ByVal coding As GHandShake.GGlobal.EACHS2Coding,
                                    ByVal UTID As String,
                                    ByVal datacarrierid As DataCarrierIdView) As PermissionResponseView

        Dim ResponseView As New GSDControl.PermissionResponseView

        ResponseView.RequestStatus = GGlobal.GGSDHS2.GetAllPermissions(CompanyCode, coding, UTID)
        If Not ResponseView.RequestStatus.Value Then
            Return ResponseView
        End If

        ResponseView.Permissions = New GSDControl.GPermissionCollection
        Dim hs2permission As GHandShake.GPermission = Nothing
        Dim Res As Boolean = GGlobal.GGSDHS2.GetFirstPermission(hs2permission)

        While Res

            Dim Permission As New GPermissionHSH2(datacarrierid)
            Dim Ticket As New GData.GTicket
            With Permission
                .Label = "Titre inconnu"
                .IsCapableLastUse = True
                .IsValidityDateAndHour = True
                .IsKnownStartValididityDate = True
                .IssuerG7CompanyCode = CompanyCode
                .IssuerControlId = ControlId
                .UTID = UTID
                .coding = coding
                .Id = hs2permission.UPId
                .AccessControlPermId = hs2permission.UPId
                .TicketNumber = hs2permission.GetG7TicketId()
                .CashDeskCode = hs2permission.GetG7CashDeskCode()
                .OSS = hs2permission.GetG7OSS()

                ' The validity dates are filled through ByRef arguments; Visual Basic copies
                ' properties passed ByRef back once the call returns.
                hs2permission.GetG7Validity(.StartValididityDate, .EndValidityDate)
                .InfoDetail = ("UPID:" & hs2permission.UPId)

                ' The ticket code string holds a three-character ticket code followed by the usage
                ' number, so "ABC12" gives code "ABC" and usage 12. A string shorter than three
                ' characters makes Substring throw, and a remainder that is non-numeric or empty
                ' makes Short.Parse throw.
                Dim G7TicketType As String = hs2permission.GetG7TicketCode()
                If G7TicketType <> "" Then
                    .TicketCode = G7TicketType.Substring(0, 3)
                    .TicketUsage = Short.Parse(G7TicketType.Substring(3))
                    .TicketCompanyCode = CompanyCode
                    If GGlobal.GD.FindTicketWithoutKey(New GBString(.TicketCompanyCode), New GBString(.TicketCode), .TicketUsage, Ticket) Then
                        .Label = (.TicketCode & .TicketUsage.ToString() & " ") & Ticket.Label.Value
                    Else
                        ' Clearing Ticket keeps the permission-type and credit step below from
                        ' running. The code fields are emptied so the view carries no ticket that
                        ' the local data does not know.
                        Ticket = Nothing
                        .TicketCode = Nothing
                        .TicketCompanyCode = Nothing
                        .TicketUsage = 0
                    End If
                End If

                ' Each company code is set only when the matching code is non-empty, so a view
                ' never names a company for an absent price group or customer.
                .PriceGroupCode = hs2permission.GetG7PriceGroupCode()
                If .PriceGroupCode <> "" Then
                    .PriceGroupCompanyCode = CompanyCode
                End If

                ' The return value says whether the customer is known; the code itself comes back
                ' through the ByRef argument.
                .IsKnownB2BCustomer = hs2permission.GetG7ContractCustomerCode(.B2BCustomerCode)
                If .B2BCustomerCode <> "" Then
                    .B2BCustomerCompanyCode = CompanyCode
                End If

                .IsKnownB2CCustomer = hs2permission.GetG7B2CCustomerCode(.B2CCustomerCode)
                If .B2CCustomerCode <> "" Then
                    .B2CCustomerCompanyCode = CompanyCode
                End If

                ' Usage is fetched from the server only when the permission does not already carry
                ' it. The call fills PermissionUsed and LastDate on hs2permission, which the next
                ' lines read.
                If Not hs2permission.bKnownTicketUsage Then
                    GGlobal.GGSDHS2.GetPermissionUsage(CompanyCode, .coding, .UTID, hs2permission)
                End If
                .IsAlreadyUsed = hs2permission.PermissionUsed
                If .IsAlreadyUsed Then .LastUseDate = hs2permission.LastDate.Value

                ' The issuer label reads "Name (CODE)", or "Name (CODE / 17)" when a non-zero
                ' control id such as 17 came from a barcode. If the company is not found locally,
                ' the label stays unset.
                Dim IssuerCo As New GData.GCompany
                If GGlobal.GD.FindCompany(New GBString(CompanyCode), IssuerCo) Then
                    Dim IssuerLabel As String = IssuerCo.Name.Value & " (" & IssuerCo.Code.Value
                    If .IssuerControlId <> 0 Then
                        IssuerLabel &= " / " & .IssuerControlId.ToString()
                    End If
                    IssuerLabel &= ")"
                    .IssuerCompanyLabel = IssuerLabel
                End If
                If Not Ticket Is Nothing Then
                    .SetPermissionType(Ticket.PermissionType)
                    ' Credit and distance permissions also get their purchased and used credit,
                    ' written straight into the view through the ByRef arguments.
                    Select Case Ticket.PermissionType
                        Case GData.GDeclaration.ETicketPermissionType.EUseCredit,
                             GData.GDeclaration.ETicketPermissionType.EUseCreditTmp,
                             GData.GDeclaration.ETicketPermissionType.EUseDistance

                            Dim CreditStatusFound As Boolean = GGlobal.GGSDHS2.GetCredit(CompanyCode, .coding,
                                                                             .UTID, .Id, Ticket.PermissionType,
                                                                             .CreditPurchased, .CreditUsed)
                    End Select
                End If

                ' Extra properties for the issuing company are copied into MoreInfoProperty views.
                ' When the permission returns Nothing, MoreInfoProperties stays unset.
                If Not String.IsNullOrEmpty(.IssuerG7CompanyCode) Then
                    Dim prop() As GHandShake.GPermission.HS2MoreInfoProperty = hs2permission.GetMoreInfoProperties(.IssuerG7CompanyCode)
                    If prop IsNot Nothing Then
                        Dim result As New List(Of PermissionView.MoreInfoProperty)
                        For i As Integer = 0 To prop.Length - 1
                            Dim view As New PermissionView.MoreInfoProperty
                            view.Code = prop(i).Code
                            view.CompanyCode = prop(i).CompanyCode
                            view.Value = prop(i).Value
                            result.Add(view)
                        Next
                        .MoreInfoProperties = result.ToArray()
                    End If
                End If
            End With
            ResponseView.Permissions.Add(Permission)

            Res = GGlobal.GGSDHS2.GetNextPermission(hs2permission)
        End While

        ' An empty result is reported as Nothing rather than as an empty collection.
        If ResponseView.Permissions.Count = 0 Then ResponseView.Permissions = Nothing

        Return ResponseView
    End Function

    ''' <summary>
    ''' Blocks the whole carrier for the given period with blocking reason eirNone. The UTID and
    ''' coding come from the DataCarrierIdView rather than from a descriptor.
    ''' </summary>
    Public Function BlockDataCarrier(ByVal CompanyCode As String, ByVal SerialNumber As GSDControl.DataCarrierIdView, ByVal StartDate As Date, ByVal EndDate As Date, ByVal message As String) As GSDControl.ValidationView
        Dim UTID As String = SerialNumber.ToHandshakeUTID()
        Dim coding As GHandShake.GGlobal.EACHS2Coding = GHandShake.GGlobal.MakeCoding(SerialNumber.ChipType)
        Return New GSDControl.ValidationView() With {
            .Value = GGlobal.GGSDHS2.BlockTicket(CompanyCode, coding, UTID, GHandShake.GGlobal.EACHS2BlockingReason.eirNone, message, StartDate, EndDate)}
    End Function

    Public Function UnBlockDataCarrier(ByVal CompanyCode As String, ByVal SerialNumber As GSDControl.DataCarrierIdView) As ValidationView
        Dim UTID As String = SerialNumber.ToHandshakeUTID()
        Dim coding As GHandShake.GGlobal.EACHS2Coding = GHandShake.GGlobal.MakeCoding(SerialNumber.ChipType)
        Return New GSDControl.ValidationView() With {
                        .Value = GGlobal.GGSDHS2.UnBlockTicket(CompanyCode, coding, UTID)}
    End Function

    ''' <summary>
    ''' A null or empty collection counts as success. Items that are not GPermissionHSH2 are
    ''' skipped. The loop stops at the first block that fails and returns False; permissions blocked
    ''' before that one stay blocked.
    ''' </summary>
    Public Function BlockPermissions(ByVal CompanyCode As String, ByVal Permissions As GSDControl.GPermissionCollection, ByVal StartDate As Date, ByVal EndDate As Date, ByVal message As String) As GSDControl.ValidationView
        If Permissions Is Nothing OrElse Permissions.Count = 0 Then Return New GSDControl.ValidationView(True)
        For Each item As GSDControl.PermissionView In Permissions
            Dim PermHSH2 As GPermissionHSH2 = TryCast(item, GPermissionHSH2)
            If PermHSH2 IsNot Nothing AndAlso GGlobal.GGSDHS2.BlockPermission(CompanyCode, PermHSH2.coding,
                                              PermHSH2.UTID, PermHSH2.Id, GHandShake.GGlobal.EACHS2BlockingReason.eirNone, message, StartDate, EndDate) = False Then
                Return New GSDControl.ValidationView(False)
            End If
        Next
        Return New GSDControl.ValidationView(True)
    End Function

    ''' <summary>
    ''' Lifts the block on a single permission, named by its id, on the carrier's UTID.
    ''' </summary>
    Public Function UnBlockPermission(ByVal CompanyCode As String, ByVal SerialNumber As GSDControl.DataCarrierIdView, ByVal PermissionId As String) As GSDControl.ValidationView
        Dim UTID As String = SerialNumber.ToHandshakeUTID()
        Dim coding As GHandShake.GGlobal.EACHS2Coding = GHandShake.GGlobal.MakeCoding(SerialNumber.ChipType)
        Return New GSDControl.ValidationView() With {
                        .Value = GGlobal.GGSDHS2.UnBlockPermission(CompanyCode, coding, UTID, PermissionId)}
    End Function


End Class

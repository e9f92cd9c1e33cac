' Builds handshake whitelist permissions from a request's tickets and sends them, either to issue
' a chip keycard (writing a new layer on the chip) or to print or add a barcode, and cancels those
' controls for a request. The public entry points route through IsHandshake2Control_, which asks
' FindOrCheckControlData for one permission per ticket, bundles them into one whitelist record and
' sends it. CancelKeycard uses the same lookup in check-only mode. The shared counter
' iNumPermissionForRequest is reset once per send and numbers each new permission's UPID, and that
' UPID is written back into the ticket so a later send for the same ticket consumes the permission
' instead of inserting it.
Imports GDevice

''' <summary>
''' Contains method about read from, write and cancel keycard.
''' </summary>
Public Class GMEncodeCancel

    Private m_AC As GAccessControlHSH2

    ''' <summary>
    ''' Per-send permission counter, shared by every instance: IsHandshake2Control_ sets it to 0 and
    ''' FindOrCheckControlData adds 1 before building each new UPID. With three matching tickets the
    ''' UPIDs therefore end in -1, -2 and -3.
    ''' </summary>
    Private Shared iNumPermissionForRequest As Int64

    Public Sub New(ByVal AccessControl As GAccessControlHSH2)
        m_AC = AccessControl
    End Sub

    ' -------------------------------------------------------------------
    ' ------------------ ENCODE CANCEL METHODS --------------------------
    ' -------------------------------------------------------------------
    Public Function EncodeKeycard(ByVal bll As GKDLibCS.IDataCarrierUpdater, ByVal dc As GKDLibCS.RFDataCarrier, ByVal Request As GDevice.GRequest, ByVal AutoRecycle As Boolean, ByVal DeleteExpiredLevels As Boolean, ByVal IsBatch As Boolean) As GSDControl.EncodeKeycardResponseView
        ' Without a handshake config HS2CompanyCode stays 0, so the layer scan and any new layer
        ' use company 0.
        Dim Config As GSDControl.GACHS2G7Config = GSDControl.GGSDHS2.GetHandshakeConfig(Request.CompanyCode.Value)
        Dim HS2CompanyCode As Integer = 0
        Dim NewLayerHS2 As GKDLibCS.RFLayer
        Dim bm_HS2 As GKDLibCS.Coding.Handshake.bm_HS2
        If (Not Config Is Nothing) Then
            HS2CompanyCode = Config.HS2CompanyID
        End If
        Dim HS2Present As Boolean = False
        ' HS2Present records whether the chip already holds a layer with application number 30 for
        ' this company. When it does, no new layer is written further down.
        For Each NewLayerHS2 In dc.Layers
            If NewLayerHS2.ApplicationNumber = 30 And NewLayerHS2.CompanyNumber = HS2CompanyCode Then
                HS2Present = True
                Exit For
            End If
        Next

        Dim bSentOK As Boolean, FirstTicketHS2 As GDevice.GRTicketCode
        FirstTicketHS2 = Nothing

        Dim UTID As String = GHandShake.GGlobal.MakeUTID(Request.SerialNumber.Value)
        Dim coding As GHandShake.GGlobal.EACHS2Coding = GHandShake.GGlobal.MakeCoding(Request.SerialNumber.Value)

        Dim ReadAllPermission As Boolean
        Select Case Request.PaperSource
            Case GDevice.GDeclaration.EPaperSource.OPT_AFISSO_PRINTER_3, GDevice.GDeclaration.EPaperSource.PERSPECTIVA_DOT_LASSER
                ReadAllPermission = True
            Case Else
                ReadAllPermission = False
        End Select

        ' False means no ticket needed a control, or no config exists. Nothing was sent, so the
        ' keycard is reported as fine.
        If (IsHandshake2Control_(ReadAllPermission, Request, coding, UTID, bSentOK, bm_HS2, FirstTicketHS2) = False) Then
            Return New GSDControl.EncodeKeycardResponseView(True)
        End If

        If bSentOK = False Then
            Return New GSDControl.EncodeKeycardResponseView(False)
        End If

        ' FirstTicketHS2 is not Nothing here. IsHandshake2Control_ returns True only after at
        ' least one ticket matched, and it stores the first matched ticket. The layer takes its
        ' data from bm_HS2, which is filled only on a successful send, and its end date from that
        ' first ticket.
        If GGlobal.GGSDC.CommonConfig.ReadOnlyModeForCoder = False AndAlso HS2Present = False AndAlso dc.Descriptor.CanCodeLayerOnChip = True Then

            ' Per handshake 2 reader
            ' il coding potrebbe non editare nulla sul tesserino o 
            ' addirittura dare errore in scrittura
            ' in tali casi il livello handshake è gia stato chiuso e il cliente
            ' deve poter comunque utilizzare il tessernio accedendo
            ' per questo motivo questa istruzione viene protetta con un try/catch
            ' e l'errore in scrittura non atteso non viene propagato al chiamante
            GKDLibCS.Coding.Handshake.CodeHandshake.MakeNewLayer(dc, HS2CompanyCode, False, bm_HS2, FirstTicketHS2.EndValidity)

            Try
                bll.UpdateDataCarrier(dc)
            Catch ex As Exception
                GGlobal.GGSDHS2.WriteTrace(GBasicCS.TraceLevel.KFError, "Permission sent but coding fail: " & ex.Message)
            End Try


        End If

        Return New GSDControl.EncodeKeycardResponseView(True)
    End Function

    ''' <summary>
    ''' Returns OK when no barcode control applies, ERR when the send failed, and SENT together with
    ''' the barcode field and UTID when permissions were sent.
    ''' </summary>
    Public Function CreateBarcodePermissions(ByVal request As GDevice.GRequest) As GSDControl.CreateBarcodePermissionsView
        ' Barcode permissions are skipped, and reported as OK, for specimens, duplicates, requests
        ' without a ticket code or tickets, or when barcodes are disabled.
        If GGlobal.GGSDC.CommonConfig.UseBarCode = False OrElse request.IsSpecimen OrElse request.IsDuplicate() OrElse String.IsNullOrEmpty(request.TicketCode.Value) OrElse request.RTicketsCodes Is Nothing OrElse request.RTicketsCodes.Count = 0 Then
            Return New GSDControl.CreateBarcodePermissionsView(GSDControl.CreateBarcodePermissionsStatusEnum.OK)
        End If

        Dim field As New GDevice.GRField
        Dim UTID As String = ""
        Dim bSentOK As Boolean

        ' IsHandshake2ControlBCNew also returns False after a successful send through the
        ' SerialNumberToCheck path, so that case ends here as OK. A failed send through that path
        ' returns True with bSentOK False and ends as ERR below.
        If IsHandshake2ControlBCNew(request, bSentOK, field, UTID) = False Then
            Return New GSDControl.CreateBarcodePermissionsView(GSDControl.CreateBarcodePermissionsStatusEnum.OK)
        End If

        If bSentOK = False Then
            Return New GSDControl.CreateBarcodePermissionsView(GSDControl.CreateBarcodePermissionsStatusEnum.ERR)
        End If

        ' A transformable field is returned as transparent and keeps its UTID. Every other style
        ' gets an empty UTID.
        If field.Style = GDeclaration.EStyle.TRANSFORMABLE Then
            field.Style = GDeclaration.EStyle.TRANSPARENT
        Else
            UTID = String.Empty ' in the case of QRCode the message is contained inside the barcode
        End If

        Return New GSDControl.CreateBarcodePermissionsView(GSDControl.CreateBarcodePermissionsStatusEnum.SENT, field, UTID)
    End Function

    ''' <summary>
    ''' Two routes exist. If a serial number to check is given, permissions are sent under that
    ''' serial's UTID. Otherwise the barcode text is parsed, and its cash desk and ticket IDs form
    ''' the UTID. Each route maps no control to OK, a failed send to ERR and a successful send to
    ''' SENT.
    ''' </summary>
    Public Function AddBarcodePermissions(ByVal request As GDevice.GRequest, ByVal barcodeData As String) As GSDControl.CreateBarcodePermissionsStatusEnum
        If Not request.SerialNumberToCheck Is Nothing AndAlso request.SerialNumberToCheck.Value <> "" Then
            Dim bSentOK As Boolean
            If IsHandshake2ControlBCAdd(request, bSentOK, request.SerialNumberToCheck.Value) = True Then
                If bSentOK Then
                    Return GSDControl.CreateBarcodePermissionsStatusEnum.SENT
                Else
                    Return GSDControl.CreateBarcodePermissionsStatusEnum.ERR
                End If

            Else
                Return GSDControl.CreateBarcodePermissionsStatusEnum.OK
            End If
        End If

        Dim bsNew As GKDLibCS.Coding.Handshake.bm_HS2
        Try
            ' A barcode that cannot be parsed marks the request as a failed handshake test, puts
            ' the raw barcode text in StatusText and returns ERR.
            bsNew = GKDLibCS.Coding.Handshake.bm_HS2.FromBarcodeString(barcodeData)

        Catch ex As Exception
            request.StatusText = barcodeData
            request.Status = GDeclaration.ERequestStatus.RES26_ERRINTESTHANDSHAKEKO

            Return GSDControl.CreateBarcodePermissionsStatusEnum.ERR
        End Try

        Dim bSentOK2 As Boolean
        Dim CashDeskIDnew As Byte = bsNew.CashDeskID
        Dim iTicketIDNew As Integer = bsNew.TicketID
        ' Calls the overload that takes cash desk and ticket IDs. The Byte CashDeskIDnew widens to
        ' Integer.
        If IsHandshake2ControlBCAdd(request, CashDeskIDnew, iTicketIDNew, bSentOK2) = False Then
            Return GSDControl.CreateBarcodePermissionsStatusEnum.OK
        End If

        If bSentOK2 = False Then
            Return GSDControl.CreateBarcodePermissionsStatusEnum.ERR
        End If

        Return GSDControl.CreateBarcodePermissionsStatusEnum.SENT
    End Function

    ''' <summary>
    ''' Core send. It returns False when there is no config or no ticket yields a permission, and
    ''' True otherwise. bSentOK tells whether the whitelist send succeeded. On success bm holds the
    ''' data for a chip layer or barcode, and FirstTicketHS2 holds the first matched ticket.
    ''' </summary>
    Private Function IsHandshake2Control_(ByVal readAllPermissions As Boolean, ByVal Request As GDevice.GRequest, ByVal coding As GHandShake.GGlobal.EACHS2Coding, ByVal UTID As String, ByRef bSentOK As Boolean, ByRef bm As GKDLibCS.Coding.Handshake.bm_HS2, ByRef FirstTicketHS2 As GDevice.GRTicketCode) As Boolean
        Dim Permission As GHandShake.GPermission = Nothing
        Dim wlr As New GHandShake.GWhiteListRecord
        Dim bSuccess As Boolean = False
        Dim bControlDuplicated As Boolean = False
        Dim config As GSDControl.GACHS2G7Config = GSDControl.GGSDHS2.GetHandshakeConfig(Request.CompanyCode.Value)
        If config Is Nothing Then
            Return False
        End If
        ' Resetting the counter here makes UPID suffixes restart at 1 for each request that is
        ' sent.
        iNumPermissionForRequest = 0
        FirstTicketHS2 = Nothing
        Dim currentPermission As GHandShake.GPermission = Nothing
        For Each ticket As GDevice.GRTicketCode In Request.RTicketsCodes
            ' The flag is read before FindControlData, because FindOrCheckControlData writes a new
            ' PermissionUPID into the ticket. So the flag means the ticket already carried a UPID
            ' when it arrived.
            Dim bTicketControlDuplicated As Boolean = ticket.PermissionUPID <> String.Empty
            If FindControlData(Request, ticket, currentPermission, Permission) Then
                If currentPermission Is Nothing Then currentPermission = Permission
                If FirstTicketHS2 Is Nothing Then
                    FirstTicketHS2 = ticket
                End If

                If bTicketControlDuplicated Then
                    bControlDuplicated = True
                End If
                wlr.AddPermission(Permission)
                bSuccess = True
            End If
        Next
        If bSuccess = False Then
            ' Nessun controllo previsto per questa richiesta. 
            '  (Il risultato, restituito al chiamante, indica che non è stato fatto nulla)
            Return False
        End If

        ' If any matched ticket already had a UPID, the whole record is sent as CONSUME. Otherwise
        ' it is sent as INSERT.
        wlr.Action = If(bControlDuplicated, GHandShake.GGlobal.EACHS2Action.CONSUME, GHandShake.GGlobal.EACHS2Action.INSERT)

        ' The expiry is the latest of three values: today plus one year and one day, the end of
        ' the configured end date, and the latest VALIDITY end among the permissions. For example,
        ' if the end date lies after today plus one year and one day, its end of day wins, unless
        ' a ticket's validity runs later still.
        Dim newExpireDate As Date = Today.AddYears(1)
        newExpireDate = newExpireDate.AddDays(1) ' scadenza del permesso = oggi + 1 anno e 1 giorno
        If newExpireDate < (GGlobal.GD.GDConfig.EndDate.EndOfDay) Then newExpireDate = GGlobal.GD.GDConfig.EndDate.EndOfDay

        ' Prepara alla scadenza del permesso
        For Each p As GHandShake.GPermission In wlr.Permissions
            ' Permissions built from an existing UPID carry only a quantity property and no
            ' VALIDITY, so they do not move the expiry.
            For Each tsp As GHandShake.GTSProperty In p.TSPropertyList
                If tsp.TType = "VALIDITY" Then
                    If Not tsp.TTo Is Nothing Then
                        If tsp.TTo.Value > newExpireDate Then
                            newExpireDate = tsp.TTo.Value
                        End If
                    End If
                End If

            Next
        Next

        wlr.Expire.Value = newExpireDate

        Dim rqst As New GSDControl.GHS2Request(Request.CompanyCode.Value)
        wlr.SetCodingAndUTID(coding, UTID)
        rqst.AddWhitelistRecord(wlr)
        ' A KO or ERR response stores a send-error status and the error text on the request. The
        ' function still returns True, because a control was attempted.
        Dim RV As GHandShake.GResponseView = rqst.Send(True)
        If RV.Status = GHandShake.GResponseView.StatusEnum.KO Or RV.Status = GHandShake.GResponseView.StatusEnum.ERR Then
            Request.Status = GDeclaration.ERequestStatus.RES25_ERRINVIOHANDSHAKE
            If Not RV.GBError Is Nothing Then
                Request.StatusText = RV.GBError.message.Message
            End If

            bSentOK = False
        Else
            ' CByte requires the cash desk code to fit 0–255. The next three fields take the
            ' character codes of the first three characters of the first matched ticket code, and
            ' ValidityTypeNumber parses its 4th–5th characters with Val. For code "ABC07", that
            ' gives 65, 66, 67 and 7.
            bm.CompanyID = config.HS2CompanyID
            bm.CashDeskID = CByte(Request.CashDeskCode.Value)
            bm.TicketID = Request.GetControlNumber
            bm.IssuerID = 6
            bm.ProductCategory = CByte(Asc(Mid(FirstTicketHS2.TicketCode, 1, 1))) 'Tipo Prodotto
            bm.PersonCategory = CByte(Asc(Mid(FirstTicketHS2.TicketCode, 2, 1))) 'Tipo Cliente
            bm.ValidityType = CByte(Asc(Mid(FirstTicketHS2.TicketCode, 3, 1))) 'Unità di validita
            bm.ValidityTypeNumber = Val(Mid(FirstTicketHS2.TicketCode, 4, 2))

            bSentOK = True
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sends with barcode coding and a UTID built from a cash desk and ticket ID. The bm and ticket
    ''' outputs are discarded.
    ''' </summary>
    Private Function IsHandshake2ControlBCAdd(ByVal Request As GDevice.GRequest, ByVal CashDeskID As Integer, ByVal TicketID As Integer, ByRef bSentOK As Boolean) As Boolean
        Dim bmNew As GKDLibCS.Coding.Handshake.bm_HS2
        Dim ticket As GDevice.GRTicketCode = Nothing ' in the following call is not used
        Dim UTID As String = GHandShake.GGlobal.MakeUTIDBarCode(CashDeskID, TicketID)
        Return IsHandshake2Control_(True, Request, GAccessControlHSH2.MakeCodingBarCode(), UTID, bSentOK, bmNew, ticket)
    End Function

    ''' <summary>
    ''' Sends with barcode coding and a serial-number UTID. It overwrites Request.SerialNumber with
    ''' the given serial before sending, and the caller keeps that change.
    ''' </summary>
    Private Function IsHandshake2ControlBCAdd(ByVal Request As GDevice.GRequest, ByRef bSentOK As Boolean, ByVal SerialNumber As String) As Boolean
        Dim bmNew As GKDLibCS.Coding.Handshake.bm_HS2
        Dim ticket As GDevice.GRTicketCode = Nothing ' in the following call is not used
        Dim UTID As String = GHandShake.GGlobal.MakeUTID(SerialNumber)
        Request.SerialNumber.Value = SerialNumber

        Return IsHandshake2Control_(True, Request, GAccessControlHSH2.MakeCodingBarCode(), UTID, bSentOK, bmNew, ticket)
    End Function

    Private Function IsHandshake2ControlBCNew(ByVal Request As GDevice.GRequest, ByRef bSentOK As Boolean, ByVal Field As GDevice.GRField, ByRef UTID As String) As Boolean
        Dim bmNew As GKDLibCS.Coding.Handshake.bm_HS2
        Dim ticket As GDevice.GRTicketCode = Nothing ' in the following call is not used

        ' The result is inverted on purpose. A successful send through the serial-number path
        ' returns False so the caller stops with OK. A failed one returns True with bSentOK False
        ' so the caller reports ERR. The Else branch runs both when no serial is given and when
        ' that path found no control.
        If Not Request.SerialNumberToCheck Is Nothing AndAlso Request.SerialNumberToCheck.Value <> "" AndAlso IsHandshake2ControlBCAdd(Request, bSentOK, Request.SerialNumberToCheck.Value) Then
            If bSentOK Then
                Return False
            Else
                Return True
            End If
        Else
            ' For paper requests SDBCPosition must place the barcode and fill Field. Otherwise
            ' nothing is sent.
            If Request.IsPaper AndAlso Not GSDControl.GGSDControl.SDBCPosition(Request, Field) Then
                Return False ' in this case it is not possible insert barCode on request
            End If
        End If

        UTID = GHandShake.GGlobal.MakeUTIDBarCode(CByte(Request.CashDeskCode.Value), Request.GetControlNumber)

        ' A False result here means no ticket matched. bmNew is filled only when the send
        ' succeeds.
        If IsHandshake2Control_(False, Request, GAccessControlHSH2.MakeCodingBarCode(), UTID, bSentOK, bmNew, ticket) = False Then
            Return False
        End If

        Dim isNewPrinter As Boolean = False
        Dim printer As GDevice.GPrinter = GDevice.GPrinter.GetPrinter(Request.LocalPrinterCode)
        If Not printer Is Nothing Then
            Select Case printer.PrinterType.Code
                Case GDeclaration.EPrinterType.OPERA_PLUS, GDeclaration.EPrinterType.HCK, GDeclaration.EPrinterType.HCK2
                    isNewPrinter = True
            End Select
        End If


        If Request.IsPaper And bSentOK Then
            Field.FieldType = GDeclaration.EFieldType.BARCODE

            ' QRCODEPF4 is chosen only when the QRCodePF4 setting is on and the local printer is
            ' one of the three listed types. In every other case plain QRCODE is used.
            Field.Format = IIf(If(GSDControl.GCConfig.QRCodePF4 = False, False, isNewPrinter), GDeclaration.EBarCodeFormat.QRCODEPF4, GDeclaration.EBarCodeFormat.QRCODE)
            Field.AutoIncr = 0
            Field.Info = bmNew.ToBarcodeString
        End If

        ' The serial number is rewritten as the SWISSPASS chip type number, a dash and the barcode
        ' serial from cash desk and control number. This happens even when the send failed.
        Request.SerialNumber.Value = CInt(GDevice.GDeclaration.EChipType.SWISSPASS).ToString & "-" & GHandShake.GGlobal.MakeSerialNumberBarCode(CByte(Request.CashDeskCode.Value), Request.GetControlNumber)

        Return True

    End Function

    ''' <summary>
    ''' Each ticket that has a control, as judged in check-only mode, is cancelled in turn. The
    ''' first status other than completed is stored on the request and stops the loop with False. An
    ''' empty ticket list returns True.
    ''' </summary>
    Public Function CancelKeycard(ByVal bll As GKDLibCS.BLLDevice, ByVal dc As GKDLibCS.RFDataCarrier, ByVal Request As Global.GDevice.GRequest) As Boolean
        For Each Ticket As GDevice.GRTicketCode In Request.RTicketsCodes

            ' Se la richiesta gestisce un controllo corrispondente all'header del permesso (quello solo identificato dall'UPID)
            If CheckControlData(Request, Ticket) Then
                Dim RequestStatus As GDevice.GDeclaration.ERequestStatus = GGlobal.GGSDHS2.CancelHandshake2Control(Request.CompanyCode.Value, Request.SerialNumber.Value, Ticket)
                If RequestStatus <> GDevice.GDeclaration.ERequestStatus.SCS00_COMPLETED Then
                    Request.Status = RequestStatus
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    Private Function FindControlData(ByVal Request As GDevice.GRequest, ByVal Ticket As GDevice.GRTicketCode, ByVal FirstPermission As GHandShake.GPermission, ByRef Permission As GHandShake.GPermission) As Boolean
        Return FindOrCheckControlData(Request, Ticket, False, FirstPermission, Permission)
    End Function

    ''' <summary>
    ''' Check-only form: answers whether a ticket has a control, without building a permission.
    ''' </summary>
    Friend Shared Function CheckControlData(ByVal Request As Global.GDevice.GRequest, ByVal Ticket As Global.GDevice.GRTicketCode) As Boolean
        Return FindOrCheckControlData(Request, Ticket, True, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Returns whether the ticket has a control. Unless bCheckOnly is set, it also builds
    ''' Permission, assigns the ticket a new UPID and attaches validity, quantity and photo data.
    ''' Duplicates and requests without a ticket code never have a control.
    ''' </summary>
    Private Shared Function FindOrCheckControlData(ByVal Request As GDevice.GRequest, ByVal Ticket As GDevice.GRTicketCode, ByVal bCheckOnly As Boolean, ByVal FirstPermission As GHandShake.GPermission, ByRef Permission As GHandShake.GPermission) As Boolean
        Dim g7 As New GSDControl.GACHS2G7Data

        If Request.IsDuplicate Then
            Return False
        End If

        If Request.TicketCode.Value = "" Then
            Return False
        End If

        If Ticket.PermissionUPID <> "" Then

            If bCheckOnly Then
                ' Se è una richiesta di duplicate, allora la stessa permission (quella che ha 
                ' lo stesso UPID) dovrà essere annullata in successivi invii di white list.
                ' Per questo motivo, se il controllo viene previsto soltanto 
                ' per soddisfare il permesso (corrispondente all'UPID specificato),
                ' allora il controllo è previsto e quindi la risposta è positiva in presenza di 
                ' ticket UPID-based.

                Return True
            End If

            ' Se Ticket.PermissionType = 0, allora è un permesso non in possesso del cliente. Quindi un permesso che
            ' va prelevato ex novo dalla ACMS. Quindi va inserito da qui sotto.
            If Ticket.PermissionType <> 0 Then
                Return FindControlDataWithUPID(Request, Ticket, Permission)
            End If

        End If

        Dim bDocumentFound As Boolean
        Dim bControlFound As Boolean = False

        Dim Config As GSDControl.GACHS2G7Config = GSDControl.GGSDHS2.GetHandshakeConfig(Request.CompanyCode.Value)
        If Config Is Nothing Then
            Return False
        End If

        Dim iTicketUsage As Short
        ' Usage is taken from the ticket code and appended to the unit code in several keys below.
        With New GBasic.GTicketCodeUsage("", Ticket.TicketCode)
            iTicketUsage = .Usage
        End With

        Dim ticketData As GData.GTicket = GetTicketData(Request, Ticket)

        If ticketData Is Nothing Then Return False

        bControlFound = False
        ' Permission is replaced before any match is known. If nothing matches, the caller gets
        ' back an empty permission together with False.
        Permission = New GHandShake.GPermission
        Dim key, value As String

        ' Primo tentativo
        key = "Product_Category"
        value = ticketData.ProductType_Code.Value
        bDocumentFound = g7.Find(Request.CompanyCode, key, value)

        ' Secondo tentativo
        If bDocumentFound = False Then
            bDocumentFound = g7.Find(Request.CompanyCode, key, "*")
        End If

        If bDocumentFound = True Then

            bControlFound = True

            If bCheckOnly Then
                Return True
            End If
        End If


        If bControlFound = False Then
            key = "Validity_Type"
            value = ticketData.Unit_Code.Value & iTicketUsage
            bDocumentFound = g7.Find(Request.CompanyCode, key, value)
            If bDocumentFound = False Then
                bDocumentFound = g7.Find(Request.CompanyCode, key, ticketData.Unit_Code.Value)
            End If
            If bDocumentFound = False Then
                bDocumentFound = g7.Find(Request.CompanyCode, key, "*")
            End If

            If bDocumentFound = True Then

                bControlFound = True

                If bCheckOnly Then
                    Return True
                End If
            End If

        End If


        If bControlFound = False Then
            key = "Validity_Category"
            value = ticketData.Unit_Code.Value
            bDocumentFound = g7.Find(Request.CompanyCode, key, value)
            If bDocumentFound = False Then
                bDocumentFound = g7.Find(Request.CompanyCode, key, "*")
            End If

            If bDocumentFound = True Then

                bControlFound = True

                If bCheckOnly Then
                    Return True
                End If

            End If

        End If

        ' Quarto tentativo
        If bControlFound = False Then
            key = "Product_Type"
            value = ticketData.ProductType_Code.Value & ticketData.Unit_Code.Value & iTicketUsage
            bDocumentFound = g7.Find(Request.CompanyCode, key, value)
            If bDocumentFound = False Then
                bDocumentFound = g7.Find(Request.CompanyCode, key, "*")
            End If

            If bDocumentFound = True Then

                bControlFound = True

                If bCheckOnly Then
                    Return True
                End If
            End If

        End If

        ' Prelevo singolo codice prodotto
        If bControlFound = False Then
            key = "Product"
            value = Ticket.TicketCode
            bDocumentFound = g7.Find(Request.CompanyCode, key, value)
            If bDocumentFound = False Then
                bDocumentFound = g7.Find(Request.CompanyCode, key, "*")
            End If

            If bDocumentFound = True Then

                bControlFound = True

                If bCheckOnly Then
                    Return True
                End If
            End If

        End If

        ' is not useful making other attempts

        If bControlFound = False Then
            Return False
        End If

        ' Whichever key matched, all six descriptive properties are attached, so the access
        ' control can filter on any of them.
        Permission.AddTSProperty(New GHandShake.GTSProperty("Product_Category", ticketData.ProductType_Code.Value))
        Permission.AddTSProperty(New GHandShake.GTSProperty("Validity_Type", ticketData.Unit_Code.Value & iTicketUsage))
        Permission.AddTSProperty(New GHandShake.GTSProperty("Validity_Category", ticketData.Unit_Code.Value))
        Permission.AddTSProperty(New GHandShake.GTSProperty("Product_Type", ticketData.ProductType_Code.Value & ticketData.Unit_Code.Value & iTicketUsage))
        Permission.AddTSProperty(New GHandShake.GTSProperty("Product", Ticket.TicketCode))
        Permission.AddTSProperty(New GHandShake.GTSProperty("Person_Category", ticketData.CustomerType_Code.Value))


        ' Price_Group is added only if the config lists this price group or "*".
        key = "Price_Group"
        value = Request.PriceGroupCode.Value
        bDocumentFound = g7.Find(Request.CompanyCode, key, value)
        If bDocumentFound = False Then
            bDocumentFound = g7.Find(Request.CompanyCode, key, "*")
        End If
        If bDocumentFound = True Then
            Permission.AddTSProperty(New GHandShake.GTSProperty("Price_Group", Request.PriceGroupCode.Value))
        End If

        key = "B2B_Customer"
        value = Request.ContractCustomerCode.Value
        bDocumentFound = g7.Find(Request.CompanyCode, key, value)
        If bDocumentFound = False Then
            bDocumentFound = g7.Find(Request.CompanyCode, key, "*")
        End If

        If bDocumentFound = True Then
            Dim ts1 As New GHandShake.GTSProperty
            ts1.TType = key
            ' An empty B2B customer code is sent as "_NONE_" so the property always has an Id.
            If value = "" Then value = "_NONE_"
            ts1.Id = value
            Permission.AddTSProperty(ts1)
        End If

        ' customer readable (vedi spec 0139)
        key = "B2C_Customer"
        value = Request.ClientCode.Value
        ' Only a "*" entry is looked up for B2C_Customer, so any customer code qualifies once that
        ' entry exists.
        bDocumentFound = g7.Find(Request.CompanyCode, key, "*")

        If bDocumentFound = True Then
            Dim ts1 As New GHandShake.GTSProperty
            ts1.TType = key
            If value = "" Then value = "_NONE_"
            ts1.Id = value
            Permission.AddTSProperty(ts1)
        End If

        For Each info As GDevice.GRMoreInfo In Request.RMoreInfos
            key = "Additional_Attribute-" & info.Code

            ' An extra info qualifies if the config lists its code under Additional_Attribute, or
            ' lists its value under the combined key. The property type is always the combined
            ' key, for example "Additional_Attribute-ABC".
            bDocumentFound = g7.Find(Request.CompanyCode, "Additional_Attribute", info.Code)
            If bDocumentFound = False Then bDocumentFound = g7.Find(Request.CompanyCode, key, info.Value)
            If bDocumentFound = True Then
                Dim ts1 As New GHandShake.GTSProperty
                ts1.TType = key
                ts1.Id = info.Value
                Permission.AddTSProperty(ts1)

            End If

        Next

        ' Richiesto un UPID univoco per ogni ticket. Teoricamente non è richiesto che questi sia parlante.
        iNumPermissionForRequest += 1
        ' The UPID has the form season-company-cashdesk-controlnumber-counter, for example
        ' "S-C-5-1234-2" for the second permission of a request. Storing it in the ticket makes
        ' later sends use CONSUME, and lets CheckControlData answer True for that ticket.
        Permission.UPId = GGlobal.GB.ActiveSeasonCode & "-" & Trim(Request.CompanyCode.Value) & "-" & Trim(Request.CashDeskCode.Value) & "-" & Request.GetControlNumber & "-" & iNumPermissionForRequest.ToString
        Ticket.PermissionUPID = Permission.UPId
        Ticket.PermissionSerialNumber = Permission.UPId

        Dim permissionQuantity As Integer
        Dim tsp As New GHandShake.GTSProperty

        Dim nQuantityValueOK As Boolean = True
        ' now data from the specialization part
        Select Case ticketData.PermissionType
            Case GData.GDeclaration.ETicketPermissionType.ACCESSI_CONSUMATI, GData.GDeclaration.ETicketPermissionType.GIORNI_VALIDITA
                tsp.TType = "DAYS"

            Case GData.GDeclaration.ETicketPermissionType.PUNTI_VALIDITA
                tsp.TType = "POINTS"


            Case GData.GDeclaration.ETicketPermissionType.PERIODO

                tsp.TType = "TIMETICKETPERIOD"


            Case Else
                nQuantityValueOK = False
        End Select

        If nQuantityValueOK Then

            ' The ticket's own unit count wins when it is not zero. Otherwise the ticket data's
            ' count is used, and when that is null no quantity property is added.
            If Ticket.NumberOfUnit <> 0 Then permissionQuantity = Ticket.NumberOfUnit Else If ticketData.PermissionNumberOfUnits.LongIsNull Then nQuantityValueOK = False Else permissionQuantity = ticketData.PermissionNumberOfUnits.Value

        End If

        If nQuantityValueOK Then

            tsp.Id = permissionQuantity.ToString

            Permission.AddTSProperty(tsp)

        End If

        tsp = New GHandShake.GTSProperty
        tsp.TType = "VALIDITY"
        ' A start at midnight is moved to the configured day change. A day change before noon
        ' stays on the same day, and one at or after noon moves to the previous day. With day
        ' change 04:00, day D starts at D 04:00. With 22:00, it starts at D−1 22:00.
        If Ticket.StartValidity = GBasic.GBDate.StartOfDay(Ticket.StartValidity) Then
            If Config.DayChange.Value < #12:00:00 PM# Then
                tsp.From.Value = GBasic.GBDate.AddTime(Ticket.StartValidity, Config.DayChange.Value)
            Else
                tsp.From.Value = GBasic.GBDate.AddTime(Ticket.StartValidity, Config.DayChange.Value).AddDays(-1)
            End If
        Else
            tsp.From.Value = Ticket.StartValidity
        End If

        ' Deposits stay valid until the end of the configured end date.
        If Request.IsDeposit Then
            tsp.TTo.Value = GGlobal.GD.GDConfig.EndDate.EndOfDay
        Else
            ' An end at midnight becomes one second before the next day change. With 04:00, day D
            ' ends at D+1 03:59:59. With 22:00, it ends at D 21:59:59. End times other than
            ' midnight are used as given.
            If Ticket.EndValidity = GBasic.GBDate.StartOfDay(Ticket.EndValidity) Then
                If Config.DayChange.Value < #12:00:00 PM# Then
                    tsp.TTo.Value = GBasic.GBDate.AddTime(Ticket.EndValidity, Config.DayChange.Value).AddDays(1).AddSeconds(-1)
                Else
                    tsp.TTo.Value = GBasic.GBDate.AddTime(Ticket.EndValidity, Config.DayChange.Value).AddSeconds(-1)
                End If

            Else
                tsp.TTo.Value = Ticket.EndValidity
            End If
        End If

        Permission.AddTSProperty(tsp)

        SendPhoto(Request, Permission)

        Return True
    End Function

    ''' <summary>
    ''' Attaches at most one photo: the first extra info whose definition is a scanned photo and
    ''' whose code equals MoreInfoPhotoControl. When MoreInfoPhotoControl is empty, any
    ''' scanned-photo field qualifies. A name without a dot gets ".JPG" and is looked for under the
    ''' local PRINT\PHOTO folder.
    ''' </summary>
    Private Shared Sub SendPhoto(ByVal request As Global.GDevice.GRequest, ByVal permission As GHandShake.GPermission)
        Dim photoField As GDevice.GRMoreInfo
        For Each mifield As GDevice.GRMoreInfo In request.RMoreInfos
            Dim MI As New GData.GMoreInfo()
            If GGlobal.GD.FindMoreInfo(request.CompanyCode, New GBasic.GBString(mifield.Code), MI) Then
                If MI.MIType = GData.GDeclaration.EMoreInfoType.FOTOGRAFIA_SCANDITA And (mifield.Code = GGlobal.GGSDC.MoreInfoPhotoControl Or GGlobal.GGSDC.MoreInfoPhotoControl = "") Then
                    photoField = mifield
                    Dim photoName As String = photoField.Value
                    If InStr(photoName, ".") = 0 Then photoName = photoName & ".JPG"
                    photoName = GGlobal.GB.GLocalPath & "\PRINT\PHOTO\" & photoName

                    permission.AddTSPropertyPhoto(permission.UPId, photoName)

                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a reload permission that reuses the ticket's existing UPID and carries only a signed
    ''' quantity. When the ticket has no unit count, the count from the ticket data is written into
    ''' the ticket. Permission types other than days, points or period return False.
    ''' </summary>
    Private Shared Function FindControlDataWithUPID(ByVal Request As GDevice.GRequest, ByVal Ticket As GDevice.GRTicketCode, ByRef Permission As GHandShake.GPermission) As Boolean

        ' In un controllo UPID-Based, devo avvalermi dei seguenti dati:
        '
        '   1. dell'header, per la parte comune fra primo e secondo prelievo di controllo
        '   2. della property di prelievo del controllo

        If Ticket.NumberOfUnit = 0 Then
            Dim TicketData As GData.GTicket = GetTicketData(Request, Ticket)
            If Not TicketData Is Nothing AndAlso Not TicketData.PermissionNumberOfUnits.LongIsNull() Then
                Ticket.NumberOfUnit = TicketData.PermissionNumberOfUnits.Value
            End If
        End If

        Dim vtype As String = Nothing
        Select Case Ticket.PermissionType
            Case GData.GDeclaration.ETicketPermissionType.GIORNI_VALIDITA : vtype = "DAYS"
            Case GData.GDeclaration.ETicketPermissionType.PUNTI_VALIDITA : vtype = "POINTS"
            Case GData.GDeclaration.ETicketPermissionType.PERIODO : vtype = "TIMETICKETPERIOD"
        End Select

        If String.IsNullOrEmpty(vtype) Then Return False

        ' Costruisco VTICKET
        Permission = New GHandShake.GPermission
        Permission.UPId = Ticket.PermissionUPID

        ' Costruisco TSPROPERTY del DAYS (chiesto perchè utile alla ricarica)
        Dim tsp As New GHandShake.GTSProperty
        tsp.TType = vtype

        'Increment or decrement the permission quantity depending on ticket.NumberOfUnit sign.
        tsp.Id = Ticket.NumberOfUnit.ToString("+0;-0")

        Permission.AddTSProperty(tsp)

        Return True
    End Function


    ''' <summary>
    ''' Ticket data is looked up by company and price group, together with company and ticket code.
    ''' It can be Nothing, and callers check for that.
    ''' </summary>
    Private Shared Function GetTicketData(ByVal Request As GDevice.GRequest, ByVal Ticket As GDevice.GRTicketCode) As GData.GTicket
        Return GData.GDataProxy.GetTicket(New GBasic.GCodeAndCompany(Request.CompanyCode.Value, Request.PriceGroupCode.Value), New GBasic.GTicketCodeUsage(Request.CompanyCode.Value, Ticket.TicketCode))
    End Function

End Class

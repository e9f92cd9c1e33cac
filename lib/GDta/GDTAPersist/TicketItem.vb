Namespace GDTAPersist
    ''' <summary>
    ''' One ticket of a ticket item (row of TicketItem): its reservation numbers here and in the access-control
    ''' system, its permission numbers, its identification and whether it is cancelled.
    ''' </summary>
    Public Class TicketItem
        Public Property Id As String
        Public Property ReservationNumber As String
        Public Property ACReservationNumber As String
        Public Property PermissionSerialNumber As String
        Public Property ACPermissionSerialNumber As String
        Public Property ContactId As String
        Public Property Photo As Byte()
        ''' <summary>
        ''' Save writes this through CInt, where True becomes -1, while UpdateCancelationData writes
        ''' 1; LoadAll reads any nonzero value as True, so both mean cancelled.
        ''' </summary>
        Public Property IsCanceled As Boolean
        ''' <summary>
        ''' Stored and read back as its number.
        ''' </summary>
        Public Property IntegrationStatus As EIntegrationStatus
        Public Property ErrorCode As Integer
        Public Property ErrorMessage As String
        ''' <summary>
        ''' Nothing marks a booking without identification. Save and LoadAll handle
        ''' DataCarrierDescriptor as DCD and BarcodeIdentification as BC; any other kind is saved
        ''' without IdentType and read back as Nothing.
        ''' </summary>
        Public Property Identification As AbstractIdentification
        Public Property Attributes As New List(Of AbstractAttribute)

        Public ReadOnly Property SuccessfulFlag As Boolean
            Get
                Return ErrorCode = 0
            End Get
        End Property

        Public ReadOnly Property IsBookingWithoutIdentification As Boolean
            Get
                Return Identification Is Nothing
            End Get
        End Property

        Public Function CreateCancelationItem(errorCode As Integer, errorMessage As String) As TicketItem
            ' MemberwiseClone copies fields shallowly, so the copy keeps the Id and shares
            ' Identification and Photo with the booked ticket. Attributes gets a new empty list,
            ' so the cancellation record carries no attributes and does not share the booked
            ' ticket's list.
            Dim item = DirectCast(MemberwiseClone(), TicketItem)
            item.ErrorCode = errorCode
            item.ErrorMessage = errorMessage
            item.Attributes = New List(Of AbstractAttribute)
            Return item
        End Function

        ''' <summary>Marks the booked ticket cancelled.</summary>
        Public Shared Function UpdateCancelationData(partner As GPartner, ticketItemId As String, mdb As GMDB, commit As Boolean) As Boolean
            ' Rows with other operation types are not changed, such as a saved cancellation record
            ' with the same Id.
            Return Execute(mdb, "UPDATE TicketItem SET IsCanceled=1 WHERE PartnerCompanyCode=? AND PartnerCode=? AND Id=? AND OperationType=0",
                           partner.CompanyCode.Value, partner.Code.Value, ticketItemId)
        End Function

        ''' <summary>The permission serial numbers of the partner's booked tickets on this identification, in booking order.</summary>
        Public Shared Function RetrievePermissionSerialNumbers(partner As GPartner, identification As AbstractIdentification, mdb As GMDB) As List(Of String)
            ' The two casts decide IdentType: DCD for a data carrier, BC for a barcode.
            Dim dcd = TryCast(identification, DataCarrierDescriptor)
            Dim bc = TryCast(identification, BarcodeIdentification)
            ' COALESCE turns NULL columns into empty text, so they match the empty strings passed
            ' for fields the identification lacks. A barcode, for example, passes BC, empty chip,
            ' serial and Luhn values, and its identificator. Symbology is not compared.
            Return Query(mdb, "SELECT PermissionSerialNumber FROM TicketItem WHERE PartnerCompanyCode=? AND PartnerCode=? AND OperationType=0 AND IdentType=? AND " &
                         "COALESCE(ChipId,'')=? AND COALESCE(SerialNumber,'')=? AND COALESCE(LuhnNumber,'')=? AND COALESCE(Identificator,'')=? ORDER BY Position",
                         partner.CompanyCode.Value, partner.Code.Value, If(dcd IsNot Nothing, "DCD", If(bc IsNot Nothing, "BC", Nothing)),
                         If(dcd?.ChipId, ""), If(dcd?.SerialNumber, ""), If(dcd?.LuhnNumber, ""), If(bc?.Identificator, "")).Select(Function(row) Text(row, "PermissionSerialNumber")).ToList()
        End Function

        ''' <summary>
        ''' There is no OperationType filter: booked and cancellation rows of the order item both
        ''' come back, in Position order.
        ''' </summary>
        Friend Shared Function LoadAll(mdb As GMDB, partnerCompanyCode As String, partnerCode As String, orderId As String, orderItemId As String) As List(Of TicketItem)
            Dim result As New List(Of TicketItem)
            For Each row In Query(mdb, "SELECT * FROM TicketItem WHERE PartnerCompanyCode=? AND PartnerCode=? AND Order_Id=? AND OrderItem_Id=? ORDER BY Position",
                                  partnerCompanyCode, partnerCode, orderId, orderItemId)
                Dim item As New TicketItem With {
                    .Id = Text(row, "Id"), .ReservationNumber = Text(row, "ReservationNumber"), .ACReservationNumber = Text(row, "ACReservationNumber"),
                    .PermissionSerialNumber = Text(row, "PermissionSerialNumber"), .ACPermissionSerialNumber = Text(row, "ACPermissionSerialNumber"),
                    .ContactId = Text(row, "ContactId"), .IsCanceled = Number(row, "IsCanceled") <> 0,
                    .IntegrationStatus = CType(Number(row, "IntegrationStatus"), EIntegrationStatus),
                    .ErrorCode = CInt(Number(row, "ErrorCode")), .ErrorMessage = Text(row, "ErrorMessage")}
                ' Any other IdentType, including NULL read as empty text, leaves Identification
                ' Nothing.
                Select Case Text(row, "IdentType")
                    Case "DCD" : item.Identification = New DataCarrierDescriptor(Text(row, "ChipId"), Text(row, "SerialNumber"), Text(row, "LuhnNumber"))
                    ' A NULL Symbology reads as 0 before the cast.
                    Case "BC" : item.Identification = New BarcodeIdentification(Text(row, "Identificator"), CType(Number(row, "Symbology"), BarcodeSymbologyEnum))
                End Select
                result.Add(item)
            Next
            Return result
        End Function

        ''' <summary>
        ''' The attributes are saved only after the ticket row's insert succeeds, because AndAlso
        ''' stops at the first False.
        ''' </summary>
        Friend Function Save(partner As GPartner, orderId As String, orderItemId As String, operationType As EOperationType, mdb As GMDB) As Boolean
            Dim dcd = TryCast(Identification, DataCarrierDescriptor)
            Dim bc = TryCast(Identification, BarcodeIdentification)
            ' Only the AC numbers go through DBText, so an empty AC number is stored as NULL while
            ' other empty texts are written as given. Symbology is boxed with CObj because If with
            ' Nothing and an Integer would give 0 instead of NULL for a non-barcode
            ' identification.
            Return Insert(mdb, "TicketItem", "Id,Order_Id,OrderItem_Id,PartnerCompanyCode,PartnerCode,OperationType,ReservationNumber,ACReservationNumber,PermissionSerialNumber,ACPermissionSerialNumber," &
                          "ContactId,Photo,IsCanceled,IntegrationStatus,ErrorCode,ErrorMessage,IdentType,ChipId,SerialNumber,LuhnNumber,Identificator,Symbology",
                          Id, orderId, orderItemId, partner.CompanyCode.Value, partner.Code.Value, CInt(operationType), ReservationNumber, DBText(ACReservationNumber),
                          PermissionSerialNumber, DBText(ACPermissionSerialNumber), ContactId, Photo, CInt(IsCanceled), CInt(IntegrationStatus), ErrorCode, ErrorMessage,
                          If(dcd IsNot Nothing, "DCD", If(bc IsNot Nothing, "BC", Nothing)), dcd?.ChipId, dcd?.SerialNumber, dcd?.LuhnNumber, bc?.Identificator,
                          If(bc Is Nothing, Nothing, CObj(CInt(bc.Symbology)))) AndAlso
                   AbstractAttribute.SaveAll(Attributes, partner, orderId, Id, mdb)
        End Function
    End Class
End Namespace

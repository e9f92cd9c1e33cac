' Process-wide shared state used by all sessions: contact ID allocation per company and cash desk,
' reservation numbers, transaction locks and session IDs. Each operation runs under a SyncLock,
' and the private constructor leaves only the shared members usable.
Imports GBasic
Imports GDta

Friend Class Synchronizer

    Private Sub New()
    End Sub

    Private Shared _sessionCount As ULong = 0UL
    Private Shared ReadOnly _lastPersonIDList As New GCollectionLong
    Private Shared ReadOnly _lockList As New GCollectionString
    Private Shared ReadOnly _sessionIdRefDate As New DateTime(Today.Year, 1, 1)
    Private Shared ReadOnly _reservationNumberLock As New Object()

    ''' <summary>
    ''' Returns the cash desk code followed by a 7-digit sequence; cash desk "K1" with last ID 41
    ''' gives "K10000042". The database is read only when nothing is cached under
    ''' "company-cashdesk", and a cached 0 counts as missing. Later calls count up from the cached
    ''' value without reading the database again.
    ''' </summary>
    Public Shared Function GetNewContactId(companyCode As GBString, cashDeskCode As GBString, db As Database, logger As ILogger) As String
        SyncLock _lastPersonIDList
            Dim lastContactId = _lastPersonIDList.FindItem(companyCode.Value & "-" & cashDeskCode.Value)
            If lastContactId = 0 Then
                lastContactId = db.GetLastContactId(companyCode, cashDeskCode)
            Else
                _lastPersonIDList.Remove(companyCode.Value & "-" & cashDeskCode.Value)
            End If

            ' Warns as the number nears 9999999, the largest value the 7-digit format holds before
            ' the ID grows longer.
            If lastContactId > 9999000 Then
                logger.Trace(LogLevel.Warning, $"GetNewContactId: lastContactId is hight ({companyCode.Value & "-" & cashDeskCode.Value}{Format(lastContactId, "0000000")})")
            End If

            _lastPersonIDList.Add(lastContactId + 1, companyCode.Value & "-" & cashDeskCode.Value)
            Return cashDeskCode.Value & Format(lastContactId + 1, "0000000")
        End SyncLock
    End Function

    Public Shared Function GetNewReservationNumber() As String
        SyncLock _reservationNumberLock
            Return GB.InternalRef()
        End SyncLock
    End Function

#Region "Ouverture et fermeture de session"

    ''' <summary>
    ''' Returns True only for the caller that added the ID, and a second Lock on the same ID fails
    ''' until Unlock. The Finally logs the outcome after the SyncLock is left, even though Return
    ''' sits inside it.
    ''' </summary>
    Public Shared Function Lock(transactionID As String, logger As ILogger) As Boolean
        Dim isLocked = False
        Try
            SyncLock _lockList
                If Not _lockList.ExistItem(transactionID) Then
                    _lockList.Add(transactionID, transactionID)
                    isLocked = True
                End If
                Return isLocked
            End SyncLock
        Finally
            logger.Trace(LogLevel.Debug, New MessageBuilder("Synchronizer: try to lock transaction", transactionID).AppendProcessResult(isLocked))
        End Try
    End Function

    ''' <summary>
    ''' Unlocking an ID that is not held changes nothing and logs nothing.
    ''' </summary>
    Public Shared Sub Unlock(transactionID As String, logger As ILogger)
        Dim isUnlocked = False
        SyncLock _lockList
            If _lockList.ExistItem(transactionID) Then
                _lockList.Remove(transactionID)
                isUnlocked = True
            End If
        End SyncLock
        If isUnlocked Then logger.Trace(LogLevel.Debug, New MessageBuilder("Synchronizer: unlock transaction", transactionID))
    End Sub

    ''' <summary>
    ''' The ID is the whole minutes since 1 January of the year the class was initialised, rounded
    ''' up, times 10000, plus a running counter. For example, 90.5 minutes with counter 7 gives
    ''' 910007. It shares _lockList's lock to protect the counter.
    ''' </summary>
    Public Shared Function NewSessionId() As ULong
        SyncLock _lockList
            _sessionCount += 1
            Return CULng(Math.Ceiling((Now - _sessionIdRefDate).TotalMinutes)) * 10000UL + _sessionCount
        End SyncLock
    End Function

#End Region

End Class

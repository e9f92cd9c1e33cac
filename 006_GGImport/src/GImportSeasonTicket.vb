' Declares a private record pairing a season ticket number with its warning message.
Imports System
Imports GBasic
Imports GData
Imports GSale


Partial Class GImportSeasonTicket
Inherits GBasic.GDBContext
#Region "member variables"
    Private Class GWarningMessage
        Public SeasonTicketNumber As String
        Public Message As String
    End Class
#End Region
End Class

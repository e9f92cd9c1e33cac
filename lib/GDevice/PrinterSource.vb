Public Class PrinterSource

    ''' <summary>
    ''' The TaCo sources hold contactless (RF) tickets, every other source paper ones.
    ''' </summary>
    Public Shared Function IsPrinterSourceContactless(ByVal paperSource As GDeclaration.EPaperSource) As Boolean
        Select Case paperSource
            Case GDeclaration.EPaperSource.TaCoHSR, GDeclaration.EPaperSource.TaCoSR
                Return True
        End Select
        Return False
    End Function

    Public Shared Function IsPrinterSourcePaper(ByVal paperSource As GDeclaration.EPaperSource) As Boolean
        Return Not IsPrinterSourceContactless(paperSource)
    End Function

End Class

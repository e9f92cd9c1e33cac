Namespace GDTAPersist
    ''' <summary>The contractor data XML published for a partner's contract (row of ContractorData).</summary>
    Public Class ContractorData
        Public Property Xml As String

        ''' <summary>
        ''' Only the first row matching all four codes is read, inside the loop. When none matches,
        ''' the loop is skipped and Nothing is returned, so callers must test for it before using
        ''' Xml.
        ''' </summary>
        Public Shared Function Find(partnerCompanyCode As String, partnerCode As String, contractCompanyCode As String, contractCode As String, mdb As GMDB) As ContractorData
            For Each row In Query(mdb, "SELECT Xml FROM ContractorData WHERE PartnerCompanyCode=? AND PartnerCode=? AND ContractCompanyCode=? AND ContractCode=?",
                                  partnerCompanyCode, partnerCode, contractCompanyCode, contractCode)
                Return New ContractorData With {.Xml = Text(row, "Xml")}
            Next
            Return Nothing
        End Function
    End Class
End Namespace

Namespace GDTAPersist
    ''' <summary>The product catalog XML published for a partner's contract (row of CatalogData).</summary>
    Public Class CatalogData
        Public Property Xml As String

        ''' <summary>
        ''' Returns from inside the loop, so only the first matching row is read. With no match the
        ''' loop never runs and Nothing comes back, which callers must check before reading Xml.
        ''' </summary>
        Public Shared Function Find(partnerCompanyCode As String, partnerCode As String, contractCompanyCode As String, contractCode As String, mdb As GMDB) As CatalogData
            For Each row In Query(mdb, "SELECT Xml FROM CatalogData WHERE PartnerCompanyCode=? AND PartnerCode=? AND ContractCompanyCode=? AND ContractCode=?",
                                  partnerCompanyCode, partnerCode, contractCompanyCode, contractCode)
                Return New CatalogData With {.Xml = Text(row, "Xml")}
            Next
            Return Nothing
        End Function
    End Class
End Namespace

''' <summary>The lock that the catalog publication sets on a partner's contract while it runs (row of PartnerContractLock).</summary>
Public Class GpartnerContractLock
    Public Function IsPublicationRunning(partnerCompanyCode As GBString, partnerCode As GBString, contractCompanyCode As GBString, contractCode As GBString, mdb As GMDB) As Boolean
        For Each row In Query(mdb, "SELECT 1 AS Found FROM PartnerContractLock WHERE PartnerCompanyCode=? AND PartnerCode=? AND ContractCompanyCode=? AND ContractCode=?",
                              partnerCompanyCode.Value, partnerCode.Value, contractCompanyCode.Value, contractCode.Value)
            Return True
        Next
        Return False
    End Function
End Class

''' <summary>A ticket seller of a partner (row of PartnerB2B), with its own access-control seller code.</summary>
Public Class GPartnerB2B
    Public CompanyCode As New GBString
    Public Code As New GBString
    Public TicketSellerId As New GBString
    Public ACSellerCode As New GBString

    ''' <summary>
    ''' Fills the fields from the first matching row and returns True. With no match the fields keep
    ''' their values and False is returned; a failed query throws.
    ''' </summary>
    Public Function Find(companyCode As GBString, code As GBString, ticketSellerId As GBString, mdb As GMDB) As Boolean
        For Each row In Query(mdb, "SELECT * FROM PartnerB2B WHERE CompanyCode=? AND Code=? AND TicketSellerId=?", companyCode.Value, code.Value, ticketSellerId.Value)
            ' Me. is needed because the parameters share the fields' names.
            Me.CompanyCode.Value = Text(row, "CompanyCode")
            Me.Code.Value = Text(row, "Code")
            Me.TicketSellerId.Value = Text(row, "TicketSellerId")
            ACSellerCode.Value = Text(row, "ACSellerCode")
            Return True
        Next
        Return False
    End Function
End Class

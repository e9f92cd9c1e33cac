Namespace GDTAPersist
    ''' <summary>The DTA settings of a company: the access-control system it uses (row of Config).</summary>
    Public Class Config
        Public Property CompanyCode As String
        Public Property ACType As EControlType

        Public Shared Function Retrieve(companyCode As String, mdb As GMDB) As Config
            For Each row In Query(mdb, "SELECT * FROM Config WHERE CompanyCode=?", companyCode)
                Return New Config With {.CompanyCode = Text(row, "CompanyCode"), .ACType = CType(Number(row, "ACType"), EControlType)}
            Next
            Return Nothing
        End Function
    End Class
End Namespace

''' <summary>A company that the DTA service serves (one row of Config).</summary>
Public Class GConfig
    Public CompanyCode As New GBString
End Class

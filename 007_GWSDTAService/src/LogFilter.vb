' Decides whether a log entry for a catalog and contractor service is covered by one configured
' filter, and whether its level passes. A match needs the service, the partner code and the
' catalog code all to match; empty criteria match anything, and non-empty codes are wildcard
' patterns where * stands for any run of characters.
Imports GDta
Imports GDta.GDTAPersist

Public Class LogFilter

    Public Sub New(catalog As String, partner As String, logLevel As LogLevel, services As System.Collections.Generic.IEnumerable(Of GDeclaration.EContractorService))
        _Catalog = catalog
        _Partner = partner
        _LogLevel = logLevel
        _Services = services

        ' The threshold never exceeds Info: a filter configured with a numerically higher level
        ' still accepts Info, while a lower configured level lowers the threshold.
        _minLevel = Math.Min(CInt(LogLevel.Info), CInt(logLevel))
    End Sub

    Public ReadOnly Property Catalog As String
    Public ReadOnly Property Partner As String
    Public ReadOnly Property LogLevel As LogLevel
    Public ReadOnly Property Services As IEnumerable(Of GDeclaration.EContractorService)

    Public Function IsMatch(catalog As CatalogDefinition, service As GDeclaration.EContractorService) As Boolean
        Return IsMatchService(service) AndAlso IsMatchPartner(catalog) AndAlso IsMatchCatalog(catalog)
    End Function

    Private Shared Function WildCardToRegular(value As String) As String
        ' Escapes the pattern, turns each escaped * back into .* and anchors both ends; for
        ' example "12-*" becomes "^12-.*$", which matches "12-A7" but not "312-A7".
        Return String.Format("^{0}$", System.Text.RegularExpressions.Regex.Escape(value).Replace("\*", ".*"))
    End Function

    Private ReadOnly _minLevel As Integer
    Public Function IsValidLevel(level As LogLevel) As Boolean
        Return CInt(level) >= _minLevel
    End Function

    Private Function IsMatchService(service As GDeclaration.EContractorService) As Boolean
        ' An empty service list means the filter applies to every service.
        If Not Services.Any Then Return True
        Return Services.Contains(service)
    End Function

    Private Function IsMatchCatalog(catalog As CatalogDefinition) As Boolean
        If catalog Is Nothing Then Return False
        If String.IsNullOrEmpty(Me.Catalog) Then Return True
        ' Matches the whole "company-contract" string case-sensitively, so a pattern without *
        ' must equal it exactly.
        Return System.Text.RegularExpressions.Regex.IsMatch(String.Format("{0}-{1}", catalog.ContractCompanyCode, catalog.ContractCode),
                                                            WildCardToRegular(Me.Catalog))
    End Function

    Private Function IsMatchPartner(catalog As CatalogDefinition) As Boolean
        If catalog Is Nothing Then Return False
        If String.IsNullOrEmpty(Partner) Then Return True
        Return System.Text.RegularExpressions.Regex.IsMatch(String.Format("{0}-{1}", catalog.PartnerCompanyCode, catalog.PartnerCode),
                                                            WildCardToRegular(Partner))
    End Function
End Class

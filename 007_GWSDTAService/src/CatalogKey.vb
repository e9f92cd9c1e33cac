''' <summary>
''' A catalog as a dictionary key: its contract, as the published tickets belong to the contract.
''' </summary>
Friend Class CatalogKey

    Private ReadOnly _key As String

    Public Sub New(catalog As CatalogDefinition)
        _key = $"{catalog.ContractCompanyCode}-{catalog.ContractCode}"
    End Sub

    Public Overrides Function Equals(obj As Object) As Boolean
        Return TypeOf obj Is CatalogKey AndAlso DirectCast(obj, CatalogKey)._key = _key
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return _key.GetHashCode()
    End Function

End Class

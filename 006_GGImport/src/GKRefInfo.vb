''' <summary>The data types of a RefInfo under the names frmAskValue gives them (GDeclaration.EDataType).</summary>
Friend Class GKRefInfo
    Public Enum ERefInfoDatatype
        ERIString = EDataType.EDTText
        ERIDate = EDataType.EDTDate
    End Enum
End Class

''' <summary>A business.</summary>
Public Class GB2BContact
    Inherits GContact

    Public Name As New GBString
    Public Description As New GBString
    Public AdditionalName As New GBString
    Public Iban As New GBString
    Public Unique_Id As New GBString
    Public ContractCustomer_CompanyCode As New GBString
    Public ContractCustomer_Code As New GBString

    ''' <summary>
    ''' Stored in the ContactType column, and GContact.GetContact builds a GB2BContact for this
    ''' value.
    ''' </summary>
    Protected Overrides ReadOnly Property ContactType As String = "B2B"

    ''' <summary>
    ''' The B2B columns that GContact merges with the common ones in AddNew and UpdateContactData.
    ''' No key here may repeat a common column name, since the merge uses Dictionary.Add, which
    ''' throws on duplicates.
    ''' </summary>
    Protected Overrides Function KindValues() As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {
            {"Name", Name.Value}, {"Description", Description.Value}, {"AdditionalName", AdditionalName.Value}, {"Iban", Iban.Value},
            {"Unique_Id", Unique_Id.Value}, {"ContractCustomer_CompanyCode", ContractCustomer_CompanyCode.Value},
            {"ContractCustomer_Code", ContractCustomer_Code.Value}}
    End Function

    ''' <summary>
    ''' Reads back the same seven columns that KindValues writes, and GetContact calls it after the
    ''' common columns are set.
    ''' </summary>
    Protected Overrides Sub LoadKind(row As GMDBResultSet)
        Name.Value = Text(row, "Name")
        Description.Value = Text(row, "Description")
        AdditionalName.Value = Text(row, "AdditionalName")
        Iban.Value = Text(row, "Iban")
        Unique_Id.Value = Text(row, "Unique_Id")
        ContractCustomer_CompanyCode.Value = Text(row, "ContractCustomer_CompanyCode")
        ContractCustomer_Code.Value = Text(row, "ContractCustomer_Code")
    End Sub
End Class

''' <summary>A private person.</summary>
Public Class GB2CContact
    Inherits GContact

    Public Title As New GBString
    Public FirstName As New GBString
    Public MiddleName As New GBString
    Public LastName As New GBString
    Public AdditionalFirstName As New GBString
    Public AdditionalLastName As New GBString
    Public Gender As EGender
    Public Nationality As New GBString
    Public AcceptsMailing As New GBBoolean
    Public BirthDate As New GBDate
    Public Photo As Byte()
    Public ClientCode As New GBString

    ''' <summary>
    ''' GetContact loads any ContactType other than B2B or GROUP, empty included, as a GB2CContact.
    ''' </summary>
    Protected Overrides ReadOnly Property ContactType As String = "B2C"

    ''' <summary>
    ''' Booleans go in through CInt, so True is stored as -1 and False as 0. Gender is stored as its
    ''' enum integer.
    ''' </summary>
    Protected Overrides Function KindValues() As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {
            {"Title", Title.Value}, {"FirstName", FirstName.Value}, {"MiddleName", MiddleName.Value}, {"LastName", LastName.Value},
            {"AdditionalFirstName", AdditionalFirstName.Value}, {"AdditionalLastName", AdditionalLastName.Value}, {"Gender", CInt(Gender)},
            {"Nationality", Nationality.Value}, {"AcceptsMailing", CInt(AcceptsMailing.Value)}, {"BirthDate", DBDate(BirthDate.Value)},
            {"Photo", Photo}, {"ClientCode", ClientCode.Value}}
    End Function

    ''' <summary>
    ''' Counterpart of KindValues, called by GetContact once the common columns are filled.
    ''' </summary>
    Protected Overrides Sub LoadKind(row As GMDBResultSet)
        Title.Value = Text(row, "Title")
        FirstName.Value = Text(row, "FirstName")
        MiddleName.Value = Text(row, "MiddleName")
        LastName.Value = Text(row, "LastName")
        AdditionalFirstName.Value = Text(row, "AdditionalFirstName")
        AdditionalLastName.Value = Text(row, "AdditionalLastName")
        Gender = CType(Number(row, "Gender"), EGender)
        Nationality.Value = Text(row, "Nationality")
        ' Any nonzero value reads as True, so the -1 that KindValues writes for True comes back as
        ' True.
        AcceptsMailing.Value = Number(row, "AcceptsMailing") <> 0
        BirthDate.Value = DateValue(row, "BirthDate")
        ClientCode.Value = Text(row, "ClientCode")
    End Sub
End Class

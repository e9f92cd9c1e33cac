''' <summary>
''' A contact of a company (row of Contact; ContactType tells the kind), with its addresses and attributes.
''' </summary>
Public MustInherit Class GContact
    Public CompanyCode As New GBString
    Public ContactID As New GBString
    Public DTAContactID As New GBString
    Public Abbreviation As New GBString
    Public Salutation As New GBString
    Public Phone As New GBString
    Public MobilePhone As New GBString
    Public Fax As New GBString
    Public EMail As New GBString
    Public Website As New GBString
    Public UpdateNeeded As New GBBoolean

    ''' <summary>
    ''' AddNew writes this to the ContactType column. GetContact maps it back: B2B to GB2BContact,
    ''' GROUP to GGroupContact and anything else to GB2CContact.
    ''' </summary>
    Protected MustOverride ReadOnly Property ContactType As String

    ''' <summary>The columns of this kind of contact besides the common ones, with their values.</summary>
    Protected MustOverride Function KindValues() As Dictionary(Of String, Object)

    Protected MustOverride Sub LoadKind(row As GMDBResultSet)

    ''' <summary>
    ''' Starts from the subclass's new dictionary and adds the common columns, so the caller owns
    ''' the result and may add to it. A key found in both throws from Dictionary.Add. CompanyCode,
    ''' ContactID and ContactType are left out, so UpdateContactData never rewrites the key or the
    ''' kind.
    ''' </summary>
    Private Function Values() As Dictionary(Of String, Object)
        Dim result = KindValues()
        result.Add("DTAContactID", DTAContactID.Value)
        result.Add("Abbreviation", Abbreviation.Value)
        result.Add("Salutation", Salutation.Value)
        result.Add("Phone", Phone.Value)
        result.Add("MobilePhone", MobilePhone.Value)
        result.Add("Fax", Fax.Value)
        result.Add("EMail", EMail.Value)
        result.Add("Website", Website.Value)
        ' True is stored as -1 through CInt, and GetContact reads any nonzero value as True.
        result.Add("UpdateNeeded", CInt(UpdateNeeded.Value))
        Return result
    End Function

    Public Function AddNew(mdb As GMDB, commit As Boolean) As Boolean
        Dim v = Values()
        v.Add("CompanyCode", CompanyCode.Value)
        v.Add("ContactID", ContactID.Value)
        v.Add("ContactType", ContactType)
        ' Keys and Values of one Dictionary enumerate in the same order, so each column name lines
        ' up with its value.
        Return Insert(mdb, "Contact", String.Join(",", v.Keys), v.Values.ToArray())
    End Function

    Public Function UpdateContactData(mdb As GMDB, commit As Boolean) As Boolean
        Dim v = Values()
        Dim args = v.Values.ToList()
        args.Add(CompanyCode.Value)
        args.Add(ContactID.Value)
        ' With keys Name and Iban the text becomes SET Name=?,Iban=? WHERE ..., and the two key
        ' values appended last fill the WHERE placeholders.
        Return Execute(mdb, $"UPDATE Contact SET {String.Join("=?,", v.Keys)}=? WHERE CompanyCode=? AND ContactID=?", args.ToArray())
    End Function

    Public Function DeleteAllAddresses(mdb As GMDB, commit As Boolean) As Boolean
        ' Matches on the two link columns that GAddress.AddNew writes.
        Return Execute(mdb, "DELETE FROM Address WHERE Contact_CompanyCode=? AND Contact_ContactID=?", CompanyCode.Value, ContactID.Value)
    End Function

    Public Function DeleteAllAttributes(mdb As GMDB, commit As Boolean) As Boolean
        ' Removes the ContactAttribute rows linked by the columns that GContactAttribute.AddNew
        ' writes.
        Return Execute(mdb, "DELETE FROM ContactAttribute WHERE Contact_CompanyCode=? AND Contact_ContactID=?", CompanyCode.Value, ContactID.Value)
    End Function

    ''' <summary>The stored contact of its kind, or Nothing.</summary>
    Public Shared Function GetContact(companyCode As GBString, contactId As GBString, mdb As GMDB) As GContact
        ' Returns on the first row, so at most one contact comes back. With no row the loop is
        ' skipped and Nothing is returned.
        For Each row In Query(mdb, "SELECT * FROM Contact WHERE CompanyCode=? AND ContactID=?", companyCode.Value, contactId.Value)
            Dim contact As GContact
            Select Case Text(row, "ContactType")
                Case "B2B" : contact = New GB2BContact
                Case "GROUP" : contact = New GGroupContact
                Case Else : contact = New GB2CContact
            End Select
            With contact
                .CompanyCode.Value = Text(row, "CompanyCode")
                .ContactID.Value = Text(row, "ContactID")
                .DTAContactID.Value = Text(row, "DTAContactID")
                .Abbreviation.Value = Text(row, "Abbreviation")
                .Salutation.Value = Text(row, "Salutation")
                .Phone.Value = Text(row, "Phone")
                .MobilePhone.Value = Text(row, "MobilePhone")
                .Fax.Value = Text(row, "Fax")
                .EMail.Value = Text(row, "EMail")
                .Website.Value = Text(row, "Website")
                .UpdateNeeded.Value = Number(row, "UpdateNeeded") <> 0
                ' The common columns are set first, then the subclass reads its own.
                .LoadKind(row)
            End With
            Return contact
        Next
        Return Nothing
    End Function
End Class

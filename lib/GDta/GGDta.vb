''' <summary>
''' The GDTA database of the DTA web service, reached through the DSN given at init, and its lookups.
''' </summary>
Public Module GGDta

    Private _dsn As String
    Private _mdb As GMDB

    ''' <summary>Keeps the DSN and opens a first connection to check it.</summary>
    Public Function InitFromWebService(dsn As String) As Boolean
        _dsn = dsn
        _mdb = New GMDB
        Return ConnectDB(_mdb)
    End Function

    Public Sub DisconnectDB()
        _mdb?.Dispose()
        _mdb = Nothing
    End Sub

    Public Function ConnectDB(mdb As GMDB) As Boolean
        Return mdb.Init(_dsn, GBasic.GDeclaration.EDBJob.MANUAL, "", "", False)
    End Function

    Public Function GetAllConfigs(mdb As GMDB) As List(Of GConfig)
        Dim result As New List(Of GConfig)
        For Each row In Query(mdb, "SELECT CompanyCode FROM Config ORDER BY CompanyCode")
            result.Add(New GConfig With {.CompanyCode = New GBString(Text(row, "CompanyCode"))})
        Next
        Return result
    End Function

    Public Function GetPartners(companyCode As GBString, mdb As GMDB) As List(Of GPartner)
        Dim result As New List(Of GPartner)
        For Each row In Query(mdb, "SELECT * FROM Partner WHERE CompanyCode=? ORDER BY Code", companyCode.Value)
            Dim partner As New GPartner
            partner.Load(row)
            result.Add(partner)
        Next
        Return result
    End Function

    Public Function GetACPermissionSerialNumber(permissionSerialNumber As GBString, mdb As GMDB, ByRef result As String) As Boolean
        Return QueryValue(mdb, "SELECT ACPermissionSerialNumber FROM TicketItem WHERE PermissionSerialNumber=? AND OperationType=0", result, permissionSerialNumber.Value)
    End Function

    Public Function GetPermissionSerialNumber(acPermissionSerialNumber As GBString, mdb As GMDB, ByRef result As String) As Boolean
        Return QueryValue(mdb, "SELECT PermissionSerialNumber FROM TicketItem WHERE ACPermissionSerialNumber=? AND OperationType=0", result, acPermissionSerialNumber.Value)
    End Function

    Public Function GetVersion(mdb As GMDB) As String
        Dim result As String = Nothing
        QueryValue(mdb, "SELECT Version FROM DtaVersion", result)
        Return result
    End Function

    ''' <summary>The highest number after the cash desk code among the company's contact ids, 0 when none.</summary>
    Public Function GetLastContactID(companyCode As GBString, cashDeskCode As GBString, mdb As GMDB) As Long
        Dim last As Long = 0
        For Each row In Query(mdb, "SELECT ContactID FROM Contact WHERE CompanyCode=? AND ContactID LIKE ?", companyCode.Value, cashDeskCode.Value & "%")
            Dim number As Long
            If Long.TryParse(Text(row, "ContactID").Substring(cashDeskCode.Value.Length), number) Then last = Math.Max(last, number)
        Next
        Return last
    End Function

#Region "Database helpers"

    ''' <summary>The rows of a query whose ? marks take the values; a failed query throws with GB.Error's text.</summary>
    Friend Iterator Function Query(mdb As GMDB, sql As String, ParamArray values() As Object) As IEnumerable(Of GMDBResultSet)
        Dim rs As GMDBResultSet = Nothing
        If Not mdb.ExecuteQueryWithResultNoNbr(sql, rs, values) Then Throw New Exception(GBGlobal.GB.Error.System)
        Do Until rs.EOF
            Yield rs
            rs.MoveNext()
        Loop
        rs.Close()
    End Function

    ''' <summary>The first column of the first row into result; False when there is no row.</summary>
    Friend Function QueryValue(mdb As GMDB, sql As String, ByRef result As String, ParamArray values() As Object) As Boolean
        For Each row In Query(mdb, sql, values)
            result = Text(row, sql.Split(" "c)(1))
            Return True
        Next
        Return False
    End Function

    Friend Function Execute(mdb As GMDB, sql As String, ParamArray values() As Object) As Boolean
        Return mdb.ExecuteQuery(sql, values)
    End Function

    ''' <summary>An INSERT of the named columns with their values.</summary>
    Friend Function Insert(mdb As GMDB, table As String, columns As String, ParamArray values() As Object) As Boolean
        Dim marks = String.Join(",", Enumerable.Repeat("?", values.Length))
        Return mdb.ExecuteQuery($"INSERT INTO {table} ({columns}) VALUES ({marks})", values)
    End Function

    Friend Function Text(row As GMDBResultSet, column As String) As String
        Dim value = row.rdoColumns(column).Value
        Return If(IsDBNull(value), "", CStr(value))
    End Function

    Friend Function Number(row As GMDBResultSet, column As String) As Long
        Dim value = row.rdoColumns(column).Value
        Return If(IsDBNull(value), 0, CLng(value))
    End Function

    Friend Function DateValue(row As GMDBResultSet, column As String) As Date
        Dim value = row.rdoColumns(column).Value
        Return If(IsDBNull(value), Date.MinValue, CDate(value))
    End Function

    ''' <summary>Nothing for an empty text, so that it is stored as NULL.</summary>
    Friend Function DBText(value As String) As Object
        Return If(String.IsNullOrEmpty(value), Nothing, value)
    End Function

    Friend Function DBDate(value As Date) As Object
        Return If(value = Date.MinValue, Nothing, CObj(value))
    End Function

#End Region

End Module

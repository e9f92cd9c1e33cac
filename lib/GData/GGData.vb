''' <summary>
''' The business database and the settings of this installation, read from GB.GPath\ini\GData.ini:
''' [Database] DSN, [Config] CompanyCode and SharedPath (a relative path is taken under GB.GPath).
''' </summary>
Public Class GGData
   ''' <summary>
   ''' Init fills these from GData.ini; DSN falls back to "G7" when the key is absent, while
   ''' CompanyCode and GSharedPath fall back to an empty string.
   ''' </summary>
   Public DSN As String = ""
   Public CompanyCode As String = ""
   Public GSharedPath As String = ""
   Public MDB As GMDB

   ''' <summary>
   ''' Returns False at once when the ini file cannot be opened. ConnectDB must come before
   ''' LoadSettings because LoadSettings queries the main currency, and AndAlso skips LoadSettings
   ''' when the connection fails.
   ''' </summary>
   Public Function Init() As Boolean
      Dim Config As New GConfig
      If Config.Init(GBGlobal.GB.GPath & "\ini\GData.ini") = False Then Return False
      Config.ReadString("Database", "DSN", "G7", DSN)
      Config.ReadString("Config", "CompanyCode", "", CompanyCode)
      Config.ReadString("Config", "SharedPath", "", GSharedPath)
      ' With GB.GPath "C:\G", SharedPath "shared" becomes "C:\G\shared" and an empty SharedPath
      ' becomes "C:\G\". A rooted path is kept as is.
      If Not IO.Path.IsPathRooted(GSharedPath) Then GSharedPath = GBGlobal.GB.GPath & "\" & GSharedPath
      Return ConnectDB() AndAlso LoadSettings(Config)
   End Function

   Public Function ConnectDB() As Boolean
      ' A second call keeps the open connection, so a DSN changed after connecting takes effect
      ' only after DisconnectDB.
      If MDB IsNot Nothing Then Return True
      MDB = New GMDB
      If MDB.Init(DSN, GBasic.GDeclaration.EDBJob.MANUAL, "", "", False) = False Then
         ' Clearing MDB after a failed Init lets a later ConnectDB try again.
         MDB = Nothing
         Return False
      End If
      Return True
   End Function

   Public Sub DisconnectDB()
      ' The cached GDConfig is not cleared here, so it survives a reconnect.
      If MDB IsNot Nothing Then
         MDB.Dispose()
         MDB = Nothing
      End If
   End Sub

   Private _GDConfig As GData.GDConfig

   ''' <summary>The season settings, read from table GDConfig at first use.</summary>
   Public ReadOnly Property GDConfig As GData.GDConfig
      Get
         ' Only the first row is read. When the query fails or the table is empty, a fresh default
         ' object is returned and nothing is cached, so the next access queries again. MDB must
         ' already be connected.
         If _GDConfig Is Nothing Then
            Dim rs As GMDBResultSet = Nothing
            If MDB.ExecuteQueryWithResultNoNbr("SELECT StartDate, EndDate, FrenchFiscalRule, TermPayment_Code FROM GDConfig", rs) = False OrElse rs.EOF Then Return New GData.GDConfig
            _GDConfig = New GData.GDConfig
            _GDConfig.StartDate.Value = CDate(rs.rdoColumns("StartDate").Value)
            _GDConfig.EndDate.Value = CDate(rs.rdoColumns("EndDate").Value)
            _GDConfig.FrenchFiscalRule = CInt(rs.rdoColumns("FrenchFiscalRule").Value) <> 0
            _GDConfig.TermPayment_Code.Value = CStr(rs.rdoColumns("TermPayment_Code").Value)
            rs.Close()
         End If
         Return _GDConfig
      End Get
   End Property

   Public Function FindCompany(ByVal Code As GBString, ByRef Company As GCompany) As Boolean
      Dim rs As GMDBResultSet = Nothing
      ' Fills the caller's object, which must not be Nothing. Returns False when the query fails
      ' or no row matches.
      If MDB.ExecuteQueryWithParameters("SELECT Code, Name FROM Company WHERE Code = ?", rs, Code.Value) = False OrElse rs.EOF Then Return False
      Company.Code.Value = CStr(rs.rdoColumns("Code").Value)
      Company.Name.Value = CStr(rs.rdoColumns("Name").Value)
      rs.Close()
      Return True
   End Function

   Public Function FindMoreInfo(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef MoreInfo As GMoreInfo) As Boolean
      Dim rs As GMDBResultSet = Nothing
      If MDB.ExecuteQueryWithParameters("SELECT CompanyCode, Code, MIType FROM MoreInfo WHERE CompanyCode = ? AND Code = ?", rs, CompanyCode.Value, Code.Value) = False OrElse rs.EOF Then Return False
      MoreInfo.CompanyCode.Value = CStr(rs.rdoColumns("CompanyCode").Value)
      MoreInfo.Code.Value = CStr(rs.rdoColumns("Code").Value)
      ' The stored integer is cast to the enum without checking that it names a defined member.
      MoreInfo.MIType = CType(CInt(rs.rdoColumns("MIType").Value), GData.GDeclaration.EMoreInfoType)
      rs.Close()
      Return True
   End Function

   Public Function FindUnit(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Unit As GUnit) As Boolean
      Dim rs As GMDBResultSet = Nothing
      ' The unit's RefUnit is later turned into a DateAdd interval by UnitRefInterval.
      If MDB.ExecuteQueryWithParameters("SELECT CompanyCode, Code, NumberOfRefUnit, RefUnit FROM Unit WHERE CompanyCode = ? AND Code = ?", rs, CompanyCode.Value, Code.Value) = False OrElse rs.EOF Then Return False
      Unit.CompanyCode.Value = CStr(rs.rdoColumns("CompanyCode").Value)
      Unit.Code.Value = CStr(rs.rdoColumns("Code").Value)
      Unit.NumberOfRefUnit.Value = CInt(rs.rdoColumns("NumberOfRefUnit").Value)
      Unit.RefUnit = CType(CInt(rs.rdoColumns("RefUnit").Value), GData.GDeclaration.ERefUnit)
      rs.Close()
      Return True
   End Function

   ''' <summary>The DateAdd interval ("n", "h", "d", "ww", "m", "yyyy") of a reference unit.</summary>
   Public Function UnitRefInterval(ByVal RefUnit As GData.GDeclaration.ERefUnit, ByRef Interval As String) As Boolean
      ' Any other value returns False and leaves Interval unchanged. For example, EWeek gives
      ' "ww", so DateAdd("ww", 2, d) lands 14 days later.
      Select Case RefUnit
         Case GData.GDeclaration.ERefUnit.EMinute : Interval = "n"
         Case GData.GDeclaration.ERefUnit.EHour : Interval = "h"
         Case GData.GDeclaration.ERefUnit.EDay : Interval = "d"
         Case GData.GDeclaration.ERefUnit.EWeek : Interval = "ww"
         Case GData.GDeclaration.ERefUnit.EMonth : Interval = "m"
         Case GData.GDeclaration.ERefUnit.EYear : Interval = "yyyy"
         Case Else : Return False
      End Select
      Return True
   End Function

   ''' <summary>The company's ticket when some price group sells it with the usage.</summary>
   Public Function FindTicketWithoutKey(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
      ' Usage is widened to Integer for the query parameter. GDataProxy.GetTicket falls back to
      ' this lookup, which accepts any price group, after the price-group lookup fails.
      Return Ticket.Load("t.CompanyCode = ? AND t.Code = ? AND EXISTS (SELECT 1 FROM PriceGroupTicket p WHERE p.TicketCompanyCode = t.CompanyCode AND p.TicketCode = t.Code AND p.Usage = ?)", CompanyCode.Value, Code.Value, CInt(Usage))
   End Function

   ''' <summary>The company's ticket when the price group sells it with the usage.</summary>
   Public Function FindTicketWithoutKeyInPG(ByVal PriceGroupCompanyCode As GBString, ByVal PriceGroupCode As GBString, ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
      ' The values follow the order of the ? marks: ticket company and code first, then price
      ' group company and code, then usage.
      Return Ticket.Load("t.CompanyCode = ? AND t.Code = ? AND EXISTS (SELECT 1 FROM PriceGroupTicket p WHERE p.TicketCompanyCode = t.CompanyCode AND p.TicketCode = t.Code AND p.PriceGroupCompanyCode = ? AND p.PriceGroupCode = ? AND p.Usage = ?)", CompanyCode.Value, Code.Value, PriceGroupCompanyCode.Value, PriceGroupCode.Value, CInt(Usage))
   End Function

   Public MMessage As New GMMessage
   Public MainCurrency As New GCurrencyX
   ''' <summary>The price group kept for the system, left out of the pick lists.</summary>
   Public ReservedPriceGroup As New GBString
   ''' <summary>Product codes are long (code and usage together) when [Config] LongProductCode is set.</summary>
   Public IsLongProductCode As Boolean

   ''' <summary>
   ''' The rest of GData.ini ([Database] Message: GData's message file under GB.G7Path; [Config] ReservedPriceGroup,
   ''' LongProductCode) and, from the database, the company's main currency (TCurrency).
   ''' </summary>
   Private Function LoadSettings(ByVal Config As GConfig) As Boolean
      ' s is reused for each read. MMessage stays uninitialised when the Message key is absent.
      Dim s As String = ""
      If Config.ReadString("Database", "Message", "", s) Then MMessage.Init(GBGlobal.GB.G7Path & "\" & s)
      ' ReservedPriceGroup stays empty when the key is missing.
      If Config.ReadString("Config", "ReservedPriceGroup", "", s) Then ReservedPriceGroup.Value = s
      Config.ReadBoolean("Config", "LongProductCode", False, IsLongProductCode)
      ' The main currency is the row with the installation's CompanyCode and Main = 1. The result
      ' of FindBy is not checked, so LoadSettings returns True even when there is no such row.
      MainCurrency.FindBy("CompanyCode", CompanyCode, "Main", 1S)
      Return True
   End Function

   Public ReadOnly Property [Error]() As GError
      Get
         Return GBGlobal.GB.Error
      End Get
   End Property

   ''' <summary>
   ''' Needs an open connection, since it reads MDB directly.
   ''' </summary>
   Public ReadOnly Property BaseType() As EBaseType
      Get
         Return MDB.BaseType
      End Get
   End Property

   ''' <summary>
   ''' Pair each call with EndTransaction. Its flag chooses between commit and rollback.
   ''' </summary>
   Public Function BeginTransaction() As Boolean
      Return MDB.BeginTransaction()
   End Function

   Public Function EndTransaction(ByVal bCommit As Boolean) As Boolean
      Return MDB.EndTransaction(bCommit)
   End Function

   Public Function FindContractCustomer(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Customer As GContractCustomer) As Boolean
      ' Like the other FindBy wrappers below, this passes column name and value pairs of the key
      ' and fills the caller's object.
      Return Customer.FindBy("CompanyCode", CompanyCode, "Code", Code)
   End Function

   Public Function FindInfoList(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef List As GInfoList) As Boolean
      Return List.FindBy("CompanyCode", CompanyCode, "Code", Code)
   End Function

   Public Function FindInfoListItem(ByVal CompanyCode As GBString, ByVal InfoList_Code As GBString, ByVal Code As GBString, ByRef Item As GInfoListItem) As Boolean
      Return Item.FindBy("CompanyCode", CompanyCode, "InfoList_Code", InfoList_Code, "Code", Code)
   End Function

   Public Function FindPriceGroup(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef PriceGroup As GPriceGroup) As Boolean
      Return PriceGroup.FindBy("CompanyCode", CompanyCode, "Code", Code)
   End Function

   ''' <summary>The rate of the tax code on the date (the latest rate starting on or before it).</summary>
   Public Function FindTaxRate(ByVal CompanyCode As GBString, ByVal TaxCode As GBString, ByVal OnDate As GBDate, ByRef Rate As Double) As Boolean
      ' Rows are sorted newest first, so the first row is the latest rate that has already
      ' started. For example, with rates starting on day 1 and day 180, OnDate day 100 excludes
      ' the day-180 rate and returns the day-1 rate. Returns False when no rate starts on or
      ' before OnDate.
      Dim rs As GMDBResultSet = Nothing
      If Not MDB.ExecuteQueryWithResultNoNbr("SELECT Rate FROM TaxRate WHERE CompanyCode=? AND TaxCode=? AND StartDate<=? ORDER BY StartDate DESC", rs, CompanyCode.Value, TaxCode.Value, OnDate.Value) OrElse rs.EOF Then Return False
      Rate = CDbl(rs.rdoColumns("Rate").Value)
      Return True
   End Function

   ''' <summary>Runs a query of the business database (the pick lists of the import tool).</summary>
   Public Function ExecuteQueryWithResultNoNbr(ByVal strQuery As String, ByRef rs As GMDBResultSet) As Boolean
      ' The query text is passed unchanged, with no parameters.
      Return MDB.ExecuteQueryWithResultNoNbr(strQuery, rs)
   End Function
End Class

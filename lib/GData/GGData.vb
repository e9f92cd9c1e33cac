''' <summary>
''' The business database and the settings of this installation, read from GB.GPath\ini\GData.ini:
''' [Database] DSN, [Config] CompanyCode and SharedPath (a relative path is taken under GB.GPath).
''' </summary>
Public Class GGData
   Public DSN As String = ""
   Public CompanyCode As String = ""
   Public GSharedPath As String = ""
   Public MDB As GMDB

   Public Function Init() As Boolean
      Dim Config As New GConfig
      If Config.Init(GBGlobal.GB.GPath & "\ini\GData.ini") = False Then Return False
      Config.ReadString("Database", "DSN", "G7", DSN)
      Config.ReadString("Config", "CompanyCode", "", CompanyCode)
      Config.ReadString("Config", "SharedPath", "", GSharedPath)
      If Not IO.Path.IsPathRooted(GSharedPath) Then GSharedPath = GBGlobal.GB.GPath & "\" & GSharedPath
      Return ConnectDB() AndAlso LoadSettings(Config)
   End Function

   Public Function ConnectDB() As Boolean
      If MDB IsNot Nothing Then Return True
      MDB = New GMDB
      If MDB.Init(DSN, GBasic.GDeclaration.EDBJob.MANUAL, "", "", False) = False Then
         MDB = Nothing
         Return False
      End If
      Return True
   End Function

   Public Sub DisconnectDB()
      If MDB IsNot Nothing Then
         MDB.Dispose()
         MDB = Nothing
      End If
   End Sub

   Public MMessage As New GMMessage
   Public GDConfig As New GDConfigX
   Public MainCurrency As New GCurrencyX
   ''' <summary>The price group kept for the system, left out of the pick lists.</summary>
   Public ReservedPriceGroup As New GBString
   ''' <summary>Product codes are long (code and usage together) when [Config] LongProductCode is set.</summary>
   Public IsLongProductCode As Boolean

   ''' <summary>
   ''' The rest of GData.ini ([Database] Message: GData's message file under GB.G7Path; [Config] ReservedPriceGroup,
   ''' LongProductCode) and, from the database, the season (DConfig) and the company's main currency (TCurrency).
   ''' </summary>
   Private Function LoadSettings(ByVal Config As GConfig) As Boolean
      Dim s As String = ""
      If Config.ReadString("Database", "Message", "", s) Then MMessage.Init(GBGlobal.GB.G7Path & "\" & s)
      If Config.ReadString("Config", "ReservedPriceGroup", "", s) Then ReservedPriceGroup.Value = s
      Config.ReadBoolean("Config", "LongProductCode", False, IsLongProductCode)
      GDConfig.FindBy()
      MainCurrency.FindBy("CompanyCode", CompanyCode, "Main", 1S)
      Return True
   End Function

   Public ReadOnly Property [Error]() As GError
      Get
         Return GBGlobal.GB.Error
      End Get
   End Property

   Public ReadOnly Property BaseType() As EBaseType
      Get
         Return MDB.BaseType
      End Get
   End Property

   Public Function BeginTransaction() As Boolean
      Return MDB.BeginTransaction()
   End Function

   Public Function EndTransaction(ByVal bCommit As Boolean) As Boolean
      Return MDB.EndTransaction(bCommit)
   End Function

   Public Function FindCompany(ByVal Code As GBString, ByRef Company As GCompany) As Boolean
      If Company Is Nothing Then Company = New GCompany
      Return Company.FindBy("Code", Code)
   End Function

   Public Function FindContractCustomer(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Customer As GContractCustomer) As Boolean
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
      Dim rs As GMDBResultSet = Nothing
      If Not MDB.ExecuteQueryWithResultNoNbr("SELECT Rate FROM TaxRate WHERE CompanyCode=? AND TaxCode=? AND StartDate<=? ORDER BY StartDate DESC", rs, CompanyCode.Value, TaxCode.Value, OnDate.Value) OrElse rs.EOF Then Return False
      Rate = CDbl(rs.rdoColumns("Rate").Value)
      Return True
   End Function

   ''' <summary>The ticket of the code and usage (any usage when Usage is 0).</summary>
   Public Function FindTicketWithoutKey(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
      If Ticket Is Nothing Then Ticket = New GTicket
      If Usage = 0 Then Return Ticket.FindBy("CompanyCode", CompanyCode, "Code", Code)
      Return Ticket.FindBy("CompanyCode", CompanyCode, "Code", Code, "Usage", Usage)
   End Function

   ''' <summary>FindTicketWithoutKey, for a ticket sold in the price group.</summary>
   Public Function FindTicketWithoutKeyInPG(ByVal PGCompanyCode As GBString, ByVal PriceGroupCode As GBString, ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
      If Ticket Is Nothing Then Ticket = New GTicket
      If Usage = 0 Then Return Ticket.FindBy("CompanyCode", CompanyCode, "Code", Code, "PriceGroup_Code", PriceGroupCode)
      Return Ticket.FindBy("CompanyCode", CompanyCode, "Code", Code, "Usage", Usage, "PriceGroup_Code", PriceGroupCode)
   End Function
End Class

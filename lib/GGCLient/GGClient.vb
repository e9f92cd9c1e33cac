''' <summary>
''' The client side of the business database (the connection of GData): clients, families, members, badges,
''' orders and payments, their look-ups and the last codes given per cash desk.
''' </summary>
Public Class GGClient
   Public CConfig As New GCConfigX
   Public Application As String = ""

   ''' <summary>
   ''' Every query here goes through GData's connection, so BeginTransaction and EndTransaction act
   ''' on the same connection that GFamily.Delete uses for members.
   ''' </summary>
   Private ReadOnly Property MDB() As GBasic.GMDB
      Get
         Return GData.GDGlobal.GD.MDB
      End Get
   End Property

   Public ReadOnly Property BaseType() As GBasic.EBaseType
      Get
         Return MDB.BaseType
      End Get
   End Property

   ''' <summary>Connects through GData's database; bAsk is for a host that would ask for a login.</summary>
   Public Function Init(ByVal bAsk As Boolean, ByVal Application As String) As Boolean
      ' No connection is opened here: the result only reports whether GData already has a DSN, so
      ' GData must be set up before Init.
      Me.Application = Application
      Return IsConnected
   End Function

   Public ReadOnly Property IsConnected() As Boolean
      Get
         ' A non-empty DSN counts as connected; the connection itself is not checked.
         Return GData.GDGlobal.GD.DSN <> ""
      End Get
   End Property

   Public Function BeginTransaction() As Boolean
      Return MDB.BeginTransaction()
   End Function

   Public Function EndTransaction(ByVal bCommit As Boolean) As Boolean
      Return MDB.EndTransaction(bCommit)
   End Function

   Public Function FindClient(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Client As GClient) As Boolean
      ' A passed object is reused and overwritten, and Nothing gets a new one. The other Find
      ' methods follow the same rule.
      If Client Is Nothing Then Client = New GClient
      Return Client.FindBy("CompanyCode", CompanyCode, "Code", Code)
   End Function

   ''' <summary>The client whose external reference is Ref.</summary>
   Public Function FindClientFromRef(ByVal CompanyCode As GBasic.GBString, ByVal Ref As GBasic.GBString, ByRef Client As GClient) As Boolean
      If Client Is Nothing Then Client = New GClient
      Return Client.FindBy("CompanyCode", CompanyCode, "CExternalRef", Ref)
   End Function

   ''' <summary>The code of the client holding the badge number (a valid badge only, when bValidOnly).</summary>
   Public Function FindClientFromSerialNumber(ByVal CompanyCode As GBasic.GBString, ByVal NumBadge As GBasic.GBString, ByRef ClientCode As GBasic.GBString, ByVal bValidOnly As Boolean) As Boolean
      Dim bh As New GBadgeHisto
      ' Valid is compared with the Short 1; without bValidOnly, any badge with the number matches,
      ' valid or not.
      Dim found As Boolean = If(bValidOnly, bh.FindBy("CompanyCode", CompanyCode, "NumBadge", NumBadge, "Valid", 1S), bh.FindBy("CompanyCode", CompanyCode, "NumBadge", NumBadge))
      ' ClientCode gets a new GBString rather than the badge's field, and is left untouched when
      ' nothing is found.
      If found Then ClientCode = New GBasic.GBString(bh.Client_Code.Value)
      Return found
   End Function

   Public Function FindBadgeHistoFromClientAndSerialNumber(ByVal CompanyCode As GBasic.GBString, ByVal NumBadge As GBasic.GBString, ByVal ClientCode As GBasic.GBString, ByVal bValidOnly As Boolean, ByRef Badge As GBadgeHisto) As Boolean
      If Badge Is Nothing Then Badge = New GBadgeHisto
      If bValidOnly Then Return Badge.FindBy("CompanyCode", CompanyCode, "NumBadge", NumBadge, "Client_Code", ClientCode, "Valid", 1S)
      Return Badge.FindBy("CompanyCode", CompanyCode, "NumBadge", NumBadge, "Client_Code", ClientCode)
   End Function

   Public Function FindFamily(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Family As GFamily) As Boolean
      If Family Is Nothing Then Family = New GFamily
      Return Family.FindBy("CompanyCode", CompanyCode, "Code", Code)
   End Function

   Public Function FindFamilyFromRef(ByVal CompanyCode As GBasic.GBString, ByVal Ref As GBasic.GBString, ByRef Family As GFamily) As Boolean
      If Family Is Nothing Then Family = New GFamily
      Return Family.FindBy("CompanyCode", CompanyCode, "FExternalRef", Ref)
   End Function

   Public Function FindMember(ByVal CompanyCode As GBasic.GBString, ByVal FamilyCode As GBasic.GBString, ByVal ClientCode As GBasic.GBString, ByRef Member As GMember) As Boolean
      If Member Is Nothing Then Member = New GMember
      Return Member.FindBy("CompanyCode", CompanyCode, "Family_Code", FamilyCode, "Client_Code", ClientCode)
   End Function

   ''' <summary>
   ''' The highest number ending the codes of Table that begin with the cash desk code (codes are the cash desk
   ''' code followed by a number); 0 when there is none.
   ''' </summary>
   Private Function FindLastCode(ByVal Table As String, ByVal CashDeskCode As GBasic.GBString, ByRef LastCode As Long) As Boolean
      Dim rs As GBasic.GMDBResultSet = Nothing
      ' Reset first, so LastCode is 0 even when the query fails.
      LastCode = 0
      ' The trailing % makes LIKE pick codes that begin with the cash desk code. The method
      ' returns False only when the query fails; no rows give True and 0.
      If Not MDB.ExecuteQueryWithResultNoNbr("SELECT Code FROM " & Table & " WHERE Code LIKE ?", rs, CashDeskCode.Value & "%") Then Return False
      While Not rs.EOF
         ' LIKE never matches NULL, so CStr always gets a value. Trailing blanks are removed
         ' before skipping the cash desk code's length. Example: cash desk K1 with codes K1007,
         ' K1012 and K1A gives rests 007, 012 and A, so LastCode ends at 12.
         Dim rest As String = Mid(RTrim(CStr(rs.rdoColumns("Code").Value)), Len(CashDeskCode.Value) + 1)
         ' An empty or non-numeric rest is skipped, and only a larger number replaces LastCode, so
         ' row order does not matter.
         If rest <> "" AndAlso IsNumeric(rest) AndAlso CLng(rest) > LastCode Then LastCode = CLng(rest)
         rs.MoveNext()
      End While
      Return True
   End Function

   Public Function FindLastClientCodeInDB(ByVal CashDeskCode As GBasic.GBString, ByRef LastCode As Long) As Boolean
      ' Client, Family, COrder and PaymentOrder codes share one numbering rule through
      ' FindLastCode.
      Return FindLastCode("Client", CashDeskCode, LastCode)
   End Function

   Public Function FindLastFamilyCodeInDB(ByVal CashDeskCode As GBasic.GBString, ByRef LastCode As Long) As Boolean
      Return FindLastCode("Family", CashDeskCode, LastCode)
   End Function

   Public Function FindLastOrderCodeInDB(ByVal CashDeskCode As GBasic.GBString, ByRef LastCode As Long) As Boolean
      ' Order codes live in the COrder table.
      Return FindLastCode("COrder", CashDeskCode, LastCode)
   End Function

   Public Function FindLastPaymentOrderCodeInDB(ByVal CashDeskCode As GBasic.GBString, ByRef LastCode As Long) As Boolean
      Return FindLastCode("PaymentOrder", CashDeskCode, LastCode)
   End Function
End Class

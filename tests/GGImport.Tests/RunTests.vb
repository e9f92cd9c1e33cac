Imports System.IO

''' <summary>
''' Batches run the way the automatic start runs them (GBatch.Run with GGlobal.Automatic), on small files: each
''' worker writes the file's records into the business database, and the run's rules hold.
''' </summary>
<Collection("GGImport")>
Public Class RunTests
   ''' <summary>
   ''' Company 01, the company the fixture starts with, used for every lookup below.
   ''' </summary>
   Private Shared ReadOnly Company As New GBString("01")

   Public Sub New(ByVal Fixture As GGImportFixture)
      ' Fails each test at once if the fixture did not start.
      Assert.True(Fixture.Started, GBGlobal.GB.Error.System)
      ' Automatic is shared state. With it set, runs take the path of the automatic start, where
      ' nothing can be asked on screen, as the asked-column test shows.
      GGlobal.Automatic = True
      ' xUnit builds this class anew for each test, so this clears the rows the tests write before
      ' every test, not only once.
      Fixture.Dispose()
   End Sub

   ''' <summary>
   ''' Defines a line (the columns in order; separated by ';' when Separated, else fixed length), an import on the
   ''' file and a batch, and runs the batch.
   ''' </summary>
   Private Shared Function RunBatch(ByVal TypeImp As EImportType, ByVal Operation As EDataOperation, ByVal Lines As String, ByVal Separated As Boolean, ByVal ParamArray Columns() As GColImp) As Boolean
      Return RunBatch(TypeImp, Operation, Lines, Separated, 1, 0, False, Columns)
   End Function

   Private Shared Function RunBatch(ByVal TypeImp As EImportType, ByVal Operation As EDataOperation, ByVal Lines As String, ByVal Separated As Boolean, ByVal First As Short, ByVal Last As Short, ByVal Simulation As Boolean, ByVal Columns() As GColImp, Optional ByVal Culture As String = "") As Boolean
      ' Always uses import index 1, so each call replaces TRL1, TRI1 and the file
      ' ggimport-test1.txt.
      Return RunImports(Simulation, Culture, DefineImport(1, TypeImp, Operation, Lines, Separated, First, Last, Columns))
   End Function

   ''' <summary>Line TRL&lt;Index&gt; and import TRI&lt;Index&gt; reading the lines from file ggimport-test&lt;Index&gt;.txt.</summary>
   Private Shared Function DefineImport(ByVal Index As Integer, ByVal TypeImp As EImportType, ByVal Operation As EDataOperation, ByVal Lines As String, ByVal Separated As Boolean, ByVal First As Short, ByVal Last As Short, ByVal ParamArray Columns() As GColImp) As GImport
      ' One temp file per index, so each import of a batch reads its own file.
      Dim Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "ggimport-test" & Index & ".txt")
      Dim Line As New GLine, Import As New GImport, n As Byte = 0
      ' The text is written exactly as given; the tests end each line with vbCrLf.
      File.WriteAllText(Path, Lines)
      ' Deletes any line, columns and import of this index first. A test may define index 1
      ' several times, as the insert, update and delete test does, and each call must start from
      ' none of them.
      For Each Sql As String In New String() {"DELETE FROM Line WHERE Code='TRL{0}'", "DELETE FROM ColImp WHERE Line_Code='TRL{0}'", "DELETE FROM Import WHERE Code='TRI{0}'"}
         GGlobal.MDB.ExecuteQuery(String.Format(Sql, Index))
      Next
      Line.CompanyCode.Value = "01"
      Line.Code.Value = "TRL" & Index
      Line.TypeImp = TypeImp
      Assert.True(Line.AddNew(True))
      ' Columns are numbered in the order given. With Separated, a ';' separator column goes
      ' before every column after the first, so Code and Name become 1 Code, 2 separator, 3 Name;
      ' without it they are 1 and 2, read by length.
      For Each c As GColImp In Columns
         If Separated AndAlso n > 0 Then
            n = CByte(n + 1)
            Dim Sep As New GColImp
            Sep.CompanyCode.Value = "01"
            Sep.Line_Code.Value = Line.Code.Value
            Sep.RefInfo_Code = ERefInfoCode.ERISeparator
            Sep.DefaultValue.Value = ";"
            Sep.Visible.Value = True
            Sep.NumOrder = n
            Assert.True(GGlobal.MColImp.AddNew(Sep, True))
         End If
         n = CByte(n + 1)
         ' The caller's column objects are filled in place with the company, the line code and the
         ' position.
         c.CompanyCode.Value = "01"
         c.Line_Code.Value = Line.Code.Value
         c.NumOrder = n
         Assert.True(GGlobal.MColImp.AddNew(c, True))
      Next
      Import.CompanyCode.Value = "01"
      Import.Code.Value = "TRI" & Index
      Import.Line_Code.Value = Line.Code.Value
      Import.FilePath.Value = Path
      Import.FilePathType = EFilePathType.EFPTFixed
      ' First and Last bound the lines that are read: 2 and 2 read only the second line.
      Import.FirstLineNumber = First
      Import.lastLineNumber = Last
      Import.DataOperation = Operation
      Assert.True(Import.AddNew(True))
      Return Import
   End Function

   ''' <summary>Batch TRB running the imports in order, with the batch's atomicity.</summary>
   ''' <summary>The atomicity of the batches that RunImports runs.</summary>
   Private Shared Atomicity As EAtomicity = EAtomicity.EABatch

   Private Shared Function RunImports(ByVal Simulation As Boolean, ByVal Culture As String, ByVal ParamArray ImportList() As GImport) As Boolean
      Dim Batch As New GBatch
      ' Removes any earlier TRB batch and its links, so each run uses a fresh batch holding only
      ' the imports given.
      GGlobal.MDB.ExecuteQuery("DELETE FROM Batch WHERE Code='TRB'")
      GGlobal.MDB.ExecuteQuery("DELETE FROM BatchImport WHERE Batch_Code='TRB'")
      Batch.CompanyCode.Value = "01"
      Batch.Code.Value = "TRB"
      Batch.Atomicity = Atomicity
      Batch.AllowAutomatic.Value = True
      Batch.Simulation.Value = Simulation
      Batch.CultureName.Value = Culture
      Assert.True(Batch.AddNew(True))
      For i As Integer = 0 To ImportList.Length - 1
         ' Link numbers run 1, 2, 3 in array order, and the run reads imports in link order.
         ' Imports that name rows created by earlier ones must therefore come after them in the
         ' list.
         Assert.True(GGlobal.MBatch.LinkImportToBatch(Batch, ImportList(i).Code, CShort(i + 1), True))
      Next
      ' Returns the run's result; a refused line makes it False.
      Return Batch.Run()
   End Function

   ''' <summary>
   ''' A visible column with only its data code, plus an optional length for fixed-length lines and
   ''' an optional translation. DefineImport gives it the company, line and position.
   ''' </summary>
   Private Shared Function Field(ByVal Code As ERefInfoCode, Optional ByVal Length As Byte = 0, Optional ByVal Translation As String = "") As GColImp
      Dim c As New GColImp
      c.RefInfo_Code = Code
      c.Length = Length
      c.Translation_Code.Value = Translation
      c.Visible.Value = True
      Return c
   End Function

   ''' <summary>
   ''' Returns Nothing when no client has the code, so the tests can assert that a row was not
   ''' written.
   ''' </summary>
   Private Shared Function ClientName(ByVal Code As String) As String
      Dim Client As New GGCLient.GClient
      If Not GGCLient.GGCGlobal.GGC.FindClient(Company, New GBString(Code), Client) Then Return Nothing
      Return Client.Name.Value
   End Function

   <Fact>
   Public Sub ClientsOfSeparatedLinesAreInserted()
      ' Two ';' lines, each a code then a name, give two clients.
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000001;Martin" & vbCrLf & "900000002;Bernard" & vbCrLf, True, Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name)))
      Assert.Equal("Martin", ClientName("900000001"))
      Assert.Equal("Bernard", ClientName("900000002"))
   End Sub

   <Fact>
   Public Sub FixedLengthColumnsAreCutAtTheirLength()
      ' Fixed length: the code column is cut at 9 characters, 900000003, and the rest of the line,
      ' Durand, is the name.
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000003Durand" & vbCrLf, False, Field(ERefInfoCode.ERI_CLI_Code, 9), Field(ERefInfoCode.ERI_CLI_Name)))
      Assert.Equal("Durand", ClientName("900000003"))
   End Sub

   <Fact>
   Public Sub InsertOrUpdateUpdatesThenDeleteRemoves()
      Dim Columns() As GColImp = {Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name)}
      ' Three runs on one code: insert Petit; insert-or-update with Grand, which replaces the
      ' name; then delete with the same line, which removes the client.
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000004;Petit" & vbCrLf, True, Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name)))
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsertUpdate, "900000004;Grand" & vbCrLf, True, Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name)))
      Assert.Equal("Grand", ClientName("900000004"))
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDODelete, "900000004;Grand" & vbCrLf, True, Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name)))
      Assert.Null(ClientName("900000004"))
   End Sub

   ''' <summary>With the batch's atomicity, a line that fails (a client code must have 9 digits) undoes the lines before it.</summary>
   <Fact>
   Public Sub ABadLineRollsTheBatchBack()
      ' The first line is good, but the second, with the 4-digit code 9005, fails. The run returns
      ' False, and the good client is absent too.
      Assert.False(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000005;Good" & vbCrLf & "9005;Bad" & vbCrLf, True, Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name)))
      Assert.Null(ClientName("900000005"))
   End Sub

   <Fact>
   Public Sub InfoListsAreInserted()
      Dim List As New GData.GInfoList
      ' An info list TIL, made from a code and a label.
      Assert.True(RunBatch(EImportType.EITInfoList, EDataOperation.EDOInsert, "TIL;Countries" & vbCrLf, True, Field(ERefInfoCode.ERI_IL_Code), Field(ERefInfoCode.ERI_IL_Label)))
      Assert.True(GData.GDGlobal.GD.FindInfoList(Company, New GBString("TIL"), List))
      Assert.Equal("Countries", List.Label.Value)
   End Sub
   <Fact>
   Public Sub ALineRangeReadsOnlyItsLines()
      ' First 2 and Last 2: only the middle line, Two, is written.
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000006;One" & vbCrLf & "900000007;Two" & vbCrLf & "900000008;Three" & vbCrLf, True, 2, 2, False, {Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name)}))
      Assert.Null(ClientName("900000006"))
      Assert.Equal("Two", ClientName("900000007"))
      Assert.Null(ClientName("900000008"))
   End Sub

   <Fact>
   Public Sub ASimulationWritesNothing()
      ' The run succeeds, yet the simulated client is never stored.
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000009;Ghost" & vbCrLf, True, 1, 0, True, {Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name)}))
      Assert.Null(ClientName("900000009"))
   End Sub

   ''' <summary>A column with a translation stores the translated value.</summary>
   <Fact>
   Public Sub ATranslatedColumnStoresTheTranslation()
      Dim Translation As New GTranslation, Item As New GTranslationItem, Client As New GGCLient.GClient
      ' Translation TRS and its items are cleared first, then H is mapped to M.
      GGlobal.MDB.ExecuteQuery("DELETE FROM Translation WHERE Code='TRS'")
      GGlobal.MDB.ExecuteQuery("DELETE FROM TranslationItem WHERE Translation_Code='TRS'")
      Translation.CompanyCode.Value = "01"
      Translation.Code.Value = "TRS"
      Translation.RefInfo_Code = ERefInfoCode.ERI_CLI_Sex
      Assert.True(Translation.AddNew(True))
      Item.CompanyCode.Value = "01"
      Item.Translation_Code.Value = "TRS"
      Item.Val.Value = "H"
      Item.ValTrans.Value = "M"
      Assert.True(GGlobal.MTranslationItem.AddNew(Item, True))
      ' The third column uses TRS, so the file's H is stored as M.
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000010;Blanc;H" & vbCrLf, True, Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name), Field(ERefInfoCode.ERI_CLI_Sex, 0, "TRS")))
      Assert.True(GGCLient.GGCGlobal.GGC.FindClient(Company, New GBString("900000010"), Client))
      Assert.Equal("M", Client.Sex.Value)
   End Sub

   ''' <summary>A batch's culture reads the file's dates (day first in fr-FR).</summary>
   <Fact>
   Public Sub TheBatchCultureReadsTheDates()
      Dim Client As New GGCLient.GClient
      ' With fr-FR, 15/12/1990 is read day first, as 15 December 1990.
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000011;Roux;15/12/1990" & vbCrLf, True, 1, 0, False, {Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name), Field(ERefInfoCode.ERI_CLI_BirthDate)}, "fr-FR"))
      Assert.True(GGCLient.GGCGlobal.GGC.FindClient(Company, New GBString("900000011"), Client))
      Assert.Equal(New Date(1990, 12, 15), Client.BirthDate.Value)
   End Sub
   ''' <summary>A column built by a builder (a constant and a counter, not read from the file) numbers the records; the
   ''' counter is saved.</summary>
   <Fact>
   Public Sub ABuilderNumbersTheRecordsAndKeepsItsCounter()
      Dim Builder As New GBuilder, Found As New GBuilder, Code As GColImp = Field(ERefInfoCode.ERI_CLI_Code)
      ' Two new items, numbered 1 and 2 from the list count. The first is the constant 9; the
      ' second is a counter from 20 with step 1 in 8 digits. Each item carries every value and
      ' uses those of its own type.
      For Each Item As GBuilderItem In New GBuilderItem() {New GBuilderItem, New GBuilderItem}
         Item.CompanyCode.Value = "01"
         Item.NumOrder = CByte(Builder.ItemList.Count + 1)
         Item.ItemType = If(Builder.ItemList.Count = 0, EBuilderItemType.EBITConstValue, EBuilderItemType.EBITCounter)
         Item.ConstValue.Value = "9"
         Item.CounterValue = 20
         Item.CounterStep = 1
         Item.CounterFormat.Value = "00000000"
         Builder.ItemList.Add(Item)
      Next
      Builder.CompanyCode.Value = "01"
      Builder.Code.Value = "TRU"
      Assert.True(GGlobal.MDB.BeginTransaction() AndAlso Builder.AddNew(False) AndAlso Builder.SaveAllItem(False))
      GGlobal.MDB.EndTransaction(True)
      Code.Builder_Code.Value = "TRU"
      ' The code column takes its value from builder TRU and, being hidden, reads no text from the
      ' file, so each line holds only the name.
      Code.Visible.Value = False
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "Alpha" & vbCrLf & "Beta" & vbCrLf, True, Code, Field(ERefInfoCode.ERI_CLI_Name)))
      ' Traced: 9 followed by 20 as 00000020 gives 900000020 for Alpha, then 900000021 for Beta.
      Assert.Equal("Alpha", ClientName("900000020"))
      Assert.Equal("Beta", ClientName("900000021"))
      Assert.True(Found.Find(Company, New GBString("TRU")) AndAlso Found.GetAllItem())
      ' After two records the saved counter is 22, the value the next record would take.
      Assert.Equal(22, Found.ItemList.Item(2).CounterValue)
   End Sub
   Private Shared Function Fields(ByVal ParamArray Codes() As ERefInfoCode) As GColImp()
      ' One plain column per data code, in the order given.
      Return Array.ConvertAll(Codes, Function(c) Field(c))
   End Function

   ''' <summary>
   ''' Runs a parameterised query on the business database and returns its column n, so each query
   ''' names its count AS n.
   ''' </summary>
   Private Shared Function Count(ByVal Sql As String, ByVal ParamArray Values() As Object) As Integer
      Dim rs As GMDBResultSet = Nothing
      Assert.True(GData.GDGlobal.GD.MDB.ExecuteQueryWithResultNoNbr(Sql, rs, Values))
      Return CInt(rs.rdoColumns("n").Value)
   End Function

   <Fact>
   Public Sub ContractCustomersAndInfoListItemsAreInserted()
      Dim Customer As New GData.GContractCustomer, Item As New GData.GInfoListItem
      ' Two imports in one batch: a contract customer (code, name, valid flag) and an item ITA of
      ' info list TIL.
      Assert.True(RunImports(False, "",
         DefineImport(1, EImportType.EITContractCustomer, EDataOperation.EDOInsert, "TCC01;Acme;1" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_CC_Code, ERefInfoCode.ERI_CC_Name, ERefInfoCode.ERI_CC_Valid)),
         DefineImport(2, EImportType.EITInfoListItem, EDataOperation.EDOInsert, "TIL;ITA;Italy" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_IL_Code, ERefInfoCode.ERI_ILI_Code, ERefInfoCode.ERI_ILI_Label))))
      Assert.True(GData.GDGlobal.GD.FindContractCustomer(Company, New GBString("TCC01"), Customer))
      Assert.Equal("Acme", Customer.Name.Value)
      Assert.True(GData.GDGlobal.GD.FindInfoListItem(Company, New GBString("TIL"), New GBString("ITA"), Item))
      Assert.Equal("Italy", Item.Label.Value)
   End Sub

   ''' <summary>Clients and contract customers, written by two libraries on one connection, commit as one batch.</summary>
   <Fact>
   Public Sub ClientsAndContractCustomersCommitAsOneBatch()
      Dim Customer As New GData.GContractCustomer
      ' Clients and contract customers are written by different libraries, yet after the single
      ' run both are present.
      Assert.True(RunImports(False, "",
         DefineImport(1, EImportType.EITClient, EDataOperation.EDOInsert, "900000017;Weber" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_CLI_Code, ERefInfoCode.ERI_CLI_Name)),
         DefineImport(2, EImportType.EITContractCustomer, EDataOperation.EDOInsert, "TCC02;Alpina" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_CC_Code, ERefInfoCode.ERI_CC_Name))))
      Assert.Equal("Weber", ClientName("900000017"))
      Assert.True(GData.GDGlobal.GD.FindContractCustomer(Company, New GBString("TCC02"), Customer))
   End Sub

   <Fact>
   Public Sub FamiliesMembersAndBadgesAreInserted()
      Dim Member As New GGCLient.GMember, Badge As New GGCLient.GBadgeHisto
      ' Linked in this order so that the member line, which names family TF001 and client
      ' 900000012, and the badge line come after the imports that create those rows.
      Assert.True(RunImports(False, "",
         DefineImport(1, EImportType.EITClient, EDataOperation.EDOInsert, "900000012;Smith" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_CLI_Code, ERefInfoCode.ERI_CLI_Name)),
         DefineImport(2, EImportType.EITFamily, EDataOperation.EDOInsert, "TF001;Smith family" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_FMY_Code, ERefInfoCode.ERI_FMY_Label)),
         DefineImport(3, EImportType.EITMember, EDataOperation.EDOInsert, "TF001;900000012;1" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_FMY_Code, ERefInfoCode.ERI_CLI_Code, ERefInfoCode.ERI_MBR_FamilyChef)),
         DefineImport(4, EImportType.EITBadgeHisto, EDataOperation.EDOInsert, "900000012;TBADGE1;1" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_CLI_Code, ERefInfoCode.ERI_BH_NumBadge, ERefInfoCode.ERI_BH_Valid))))
      Assert.True(GGCLient.GGCGlobal.GGC.FindMember(Company, New GBString("TF001"), New GBString("900000012"), Member))
      Assert.True(Member.FamilyChef.Value)
      ' The badge TBADGE1 is found from its number and the client.
      Assert.True(GGCLient.GGCGlobal.GGC.FindBadgeHistoFromClientAndSerialNumber(Company, New GBString("TBADGE1"), New GBString("900000012"), True, Badge))
   End Sub

   ''' <summary>An order, its sale line of 2 units (whose amount makes the order's total), the line's more-info (one per unit) and a payment.</summary>
   <Fact>
   Public Sub OrdersTheirLinesMoreInfosAndPaymentsAreInserted()
      Dim Order As New GGCLient.GOrder
      ' The sale line, the more-info and the payment reach the order through its external
      ' reference TEXT1. The more-info reaches the sale line through TLN1.
      Assert.True(RunImports(False, "",
         DefineImport(1, EImportType.EITClient, EDataOperation.EDOInsert, "900000014;Lebrun" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_CLI_Code, ERefInfoCode.ERI_CLI_Name)),
         DefineImport(2, EImportType.EITOrder, EDataOperation.EDOInsert, "99999999999901;900000014;TEXT1;2026-12-15" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_Order_Code, ERefInfoCode.ERI_CLI_Code, ERefInfoCode.ERI_Order_ExternalRef, ERefInfoCode.ERI_Order_OrderDate)),
         DefineImport(3, EImportType.EITOrderOperation, EDataOperation.EDOInsert, "TEXT1;SKD1;2;104;PUB;TLN1" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_Order_ExternalRef, ERefInfoCode.ERI_Ticket_UsageCode, ERefInfoCode.ERI_SO_Quantity, ERefInfoCode.ERI_SO_Amount, ERefInfoCode.ERI_SO_PriceGroupCode, ERefInfoCode.ERI_SO_ExternalRef)),
         DefineImport(4, EImportType.EITOrderMoreInfo, EDataOperation.EDOInsert, "TEXT1;TLN1;NM;Lebrun" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_Order_ExternalRef, ERefInfoCode.ERI_SO_ExternalRef, ERefInfoCode.ERI_SMI_Code, ERefInfoCode.ERI_SMI_Info)),
         DefineImport(5, EImportType.EITPaymentOrder, EDataOperation.EDOInsert, "99999999999902;CASH;104;2026-12-15;TPAY1;TEXT1" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_PORD_Code, ERefInfoCode.ERI_PORD_PaymentTypeCode, ERefInfoCode.ERI_PORD_Amount, ERefInfoCode.ERI_PORD_PaymentDate, ERefInfoCode.ERI_PORD_ExternalRef, ERefInfoCode.ERI_Order_ExternalRef))))
      Assert.True(Order.Find(GGCLient.GDeclaration.EOrderWorkTable.EOWTOrder, Company, New GBString("99999999999901")))
      ' The single sale line of 2 units for 104 makes the order's total 104.
      Assert.Equal(104.0, Order.TotalAmount.Value)
      ' One more-info line in the file gives 2 rows, one for each unit of the sale line.
      Assert.Equal(2, Count("SELECT COUNT(*) AS n FROM SMIOrder WHERE Order_Code=? AND Info=?", "99999999999901", "Lebrun"))
      Assert.Equal(1, Count("SELECT COUNT(*) AS n FROM PaymentOrder WHERE Code=? AND Amount=104", "99999999999902"))
   End Sub

   ''' <summary>A cash state with a sale of 2 units and its payment, each with a more-info (the sale's one per unit); the balance holds, so the run closes it.</summary>
   <Fact>
   Public Sub ACashStateTakesSalesPaymentsAndTheirMoreInfos()
      ' The cash state comes first, then its sale of 2 units for 52 with reference TOP1. Then
      ' comes a payment of type 10 for 52 by CASH, TOP2, which matches the sale so the balance
      ' holds. Each more-info names its operation by external reference.
      Assert.True(RunImports(False, "",
         CashStateImport(), SaleImport("2;SKD1;2;52;PUB;TOP1" & vbCrLf),
         DefineImport(3, EImportType.EITSSaleMoreInfo, EDataOperation.EDOInsert, "TOP1;NM;TMartin" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_SO_ExternalRef, ERefInfoCode.ERI_SMI_Code, ERefInfoCode.ERI_SMI_Info)),
         DefineImport(4, EImportType.EITSOperation, EDataOperation.EDOInsert, "10;52;CASH;TOP2" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_SO_OperationType, ERefInfoCode.ERI_SO_Amount, ERefInfoCode.ERI_SO_PaymentTypeCode, ERefInfoCode.ERI_SO_ExternalRef)),
         DefineImport(5, EImportType.EITSPaymentMoreInfo, EDataOperation.EDOInsert, "TOP2;NM;TReceipt 7" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_SO_ExternalRef, ERefInfoCode.ERI_SMI_Code, ERefInfoCode.ERI_SMI_Info))))
      ' The sale's more-info gives 2 rows, one per unit; the payment's gives 1.
      Assert.Equal(2, Count("SELECT COUNT(*) AS n FROM SSaleMoreInfo WHERE Info=?", "TMartin"))
      Assert.Equal(1, Count("SELECT COUNT(*) AS n FROM SPaymentMoreInfo WHERE CompanyCode=? AND Info=?", "01", "TReceipt 7"))
      ' A signature on the cash state of TOP2 shows that the run closed it.
      Assert.Equal(1, Count("SELECT COUNT(*) AS n FROM SOperation o JOIN SCashState s ON s.InternalRef = o.SCashState_InternalRef WHERE o.ExternalRef=? AND s.Signature IS NOT NULL", "TOP2"))
   End Sub

   ''' <summary>Import 1: a cash state of cashier C1 on desk model M1.</summary>
   Private Shared Function CashStateImport() As GImport
      ' Always index 1, so the tests put it first, ahead of the sales of the connected cash state.
      Return DefineImport(1, EImportType.EITSCashState, EDataOperation.EDOInsert, "C1;M1;2026-12-15" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_SCS_UserCode, ERefInfoCode.ERI_SCS_CashDeskModelCode, ERefInfoCode.ERI_SCS_AccountingDate))
   End Function

   ''' <summary>Import 2: sales of the connected cash state (type;ticket;quantity;amount;price group;reference).</summary>
   Private Shared Function SaleImport(ByVal Lines As String) As GImport
      ' Always index 2, after the cash state. The columns follow the line's order: type; ticket;
      ' quantity; amount; price group; reference.
      Return DefineImport(2, EImportType.EITSOperation, EDataOperation.EDOInsert, Lines, True, 1, 0, Fields(ERefInfoCode.ERI_SO_OperationType, ERefInfoCode.ERI_Ticket_UsageCode, ERefInfoCode.ERI_SO_Quantity, ERefInfoCode.ERI_SO_Amount, ERefInfoCode.ERI_SO_PriceGroupCode, ERefInfoCode.ERI_SO_ExternalRef))
   End Function

   Private Shared Function CashStateRows() As Integer
      ' Counts cash states and operations across the whole of both tables. An unchanged total
      ' before and after a run shows it wrote neither.
      Return Count("SELECT (SELECT COUNT(*) FROM SCashState) + (SELECT COUNT(*) FROM SOperation) AS n")
   End Function

   ''' <summary>A simulation of a cash state, its sale and clients writes none of them.</summary>
   <Fact>
   Public Sub ASimulatedCashStateWritesNothing()
      Dim Rows As Integer = CashStateRows()
      ' With simulation on, the cash state, the sale and the client all run and the batch
      ' succeeds.
      Assert.True(RunImports(True, "", CashStateImport(), SaleImport("2;SKD1;1;52;PUB;TOP3" & vbCrLf),
         DefineImport(3, EImportType.EITClient, EDataOperation.EDOInsert, "900000018;Simon" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_CLI_Code, ERefInfoCode.ERI_CLI_Name))))
      Assert.Equal(Rows, CashStateRows())
      Assert.Null(ClientName("900000018"))
   End Sub

   ''' <summary>A refused sale line (a price group that does not exist) rolls back the cash state and the sale before it,
   ''' under batch atomicity and under line atomicity (where the failed run ends no worker's transaction).</summary>
   <Fact>
   Public Sub ARefusedSaleRollsTheCashStateBack()
      Dim Rows As Integer = CashStateRows()
      ' The second sale names price group NOPG, which does not exist. Under EABatch the run fails
      ' and the count is unchanged.
      Assert.False(RunImports(False, "", CashStateImport(), SaleImport("2;SKD1;1;52;PUB;TOP4" & vbCrLf & "2;SKD1;1;52;NOPG;TOP5" & vbCrLf)))
      Assert.Equal(Rows, CashStateRows())
      ' Then the same under EALine, set on the shared field and restored in Finally so that later
      ' tests run with EABatch.
      Atomicity = EAtomicity.EALine
      Try
         Assert.False(RunImports(False, "", CashStateImport(), SaleImport("2;SKD1;1;52;PUB;TOP6" & vbCrLf & "2;SKD1;1;52;NOPG;TOP7" & vbCrLf)))
      Finally
         Atomicity = EAtomicity.EABatch
      End Try
      ' After the failed line-atomicity run, no cash state is left connected.
      Assert.False(GSale.GSLGlobal.GSL.IsSCashStateConnected())
      Assert.Equal(Rows, CashStateRows())
   End Sub

   ''' <summary>A program runs before the import reads its file, and the file is deleted after.</summary>
   <Fact>
   Public Sub TasksRunBeforeAndAfterTheImport()
      ' A marker file in the temp folder. It is deleted first, so its presence afterwards proves
      ' the first task ran.
      Dim Marker As String = IO.Path.Combine(IO.Path.GetTempPath(), "ggimport-task.txt")
      Dim Import As GImport = DefineImport(1, EImportType.EITClient, EDataOperation.EDOInsert, "900000015;Task" & vbCrLf, True, 1, 0, Fields(ERefInfoCode.ERI_CLI_Code, ERefInfoCode.ERI_CLI_Name))
      File.Delete(Marker)
      For Each Task As GTaskImp In New GTaskImp() {New GTaskImp, New GTaskImp}
         Task.CompanyCode.Value = "01"
         ' NumOrder comes from the list count, 1 then 2, and decides each task. Task 1 is a shell
         ' command, touch on the marker, run before the import; task 2 deletes the import's file
         ' after it.
         Task.NumOrder = CShort(Import.TaskImpList.Count + 1)
         Task.TaskType = If(Task.NumOrder = 1, ETaskImpType.ETITShellCmd, ETaskImpType.ETITDeteteFile)
         Task.StartType = If(Task.NumOrder = 1, ETaskStartType.ETSTBeforeRun, ETaskStartType.ETSTAfterRun)
         Task.TaskValue.Value = If(Task.NumOrder = 1, "touch " & Marker, "")
         Import.TaskImpList.Add(Task)
      Next
      ' The tasks are saved on their own, after DefineImport has already saved the import.
      Assert.True(Import.SaveAllTask(True))
      Assert.True(RunImports(False, "", Import))
      Assert.Equal("Task", ClientName("900000015"))
      Assert.True(File.Exists(Marker))
      ' The file the import read is gone, deleted by the after-run task.
      Assert.False(File.Exists(Import.FilePath.Value))
   End Sub
   ''' <summary>A client-code builder gives the next codes of a cash desk: its code and a 7-digit number after the last one.</summary>
   <Fact>
   Public Sub AClientCodeBuilderGivesTheCashDeskNextCodes()
      Dim Builder As New GBuilder, Item As New GBuilderItem, Code As GColImp = Field(ERefInfoCode.ERI_CLI_Code)
      ' Clients whose code starts with 98 are deleted first, so no earlier code of this form is
      ' left.
      GData.GDGlobal.GD.MDB.ExecuteQuery("DELETE FROM Client WHERE Code LIKE '98%'")
      Item.CompanyCode.Value = "01"
      Item.NumOrder = 1
      ' One client-code item with the constant 98.
      Item.ItemType = EBuilderItemType.EBITClientCode
      Item.ConstValue.Value = "98"
      Builder.ItemList.Add(Item)
      Builder.CompanyCode.Value = "01"
      Builder.Code.Value = "TRC"
      Assert.True(GGlobal.MDB.BeginTransaction() AndAlso Builder.AddNew(False) AndAlso Builder.SaveAllItem(False))
      GGlobal.MDB.EndTransaction(True)
      Code.Builder_Code.Value = "TRC"
      Code.Visible.Value = False
      ' The code column is hidden and built by TRC, as in the counter test, so the file holds
      ' names only.
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "Nord" & vbCrLf & "Sud" & vbCrLf, True, Code, Field(ERefInfoCode.ERI_CLI_Name)))
      ' Traced: 98 followed by the 7-digit numbers 0000001 and 0000002 gives 980000001 for Nord
      ' and 980000002 for Sud.
      Assert.Equal("Nord", ClientName("980000001"))
      Assert.Equal("Sud", ClientName("980000002"))
   End Sub

   ''' <summary>A column whose value is asked when the file leaves it empty cannot run without a window: the automatic run fails.</summary>
   <Fact>
   Public Sub AnAskedColumnStopsAnAutomaticRun()
      Dim Name As GColImp = Field(ERefInfoCode.ERI_CLI_Name)
      Name.Asked.Value = True
      ' The name field of the only line is empty and asked. With Automatic set, the run returns
      ' False and the client is not written.
      Assert.False(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000016;" & vbCrLf, True, Field(ERefInfoCode.ERI_CLI_Code), Name))
      Assert.Null(ClientName("900000016"))
   End Sub
End Class

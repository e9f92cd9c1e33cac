Imports System.IO

''' <summary>
''' Batches run the way the automatic start runs them (GBatch.Run with GGlobal.Automatic), on small files: each
''' worker writes the file's records into the business database, and the run's rules hold.
''' </summary>
<Collection("GGImport")>
Public Class RunTests
   Private Shared ReadOnly Company As New GBString("01")

   Public Sub New(ByVal Fixture As GGImportFixture)
      Assert.True(Fixture.Started, GBGlobal.GB.Error.System)
      GGlobal.Automatic = True
      Fixture.Dispose()
   End Sub

   ''' <summary>
   ''' Defines line TRL (the columns in order; separated by ';' when Separated, else fixed length), import TRI on the
   ''' file and batch TRB, and runs the batch.
   ''' </summary>
   Private Shared Function RunBatch(ByVal TypeImp As EImportType, ByVal Operation As EDataOperation, ByVal Lines As String, ByVal Separated As Boolean, ByVal ParamArray Columns() As GColImp) As Boolean
      Return RunBatch(TypeImp, Operation, Lines, Separated, 1, 0, False, Columns)
   End Function

   Private Shared Function RunBatch(ByVal TypeImp As EImportType, ByVal Operation As EDataOperation, ByVal Lines As String, ByVal Separated As Boolean, ByVal First As Short, ByVal Last As Short, ByVal Simulation As Boolean, ByVal Columns() As GColImp, Optional ByVal Culture As String = "") As Boolean
      Dim Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "ggimport-test.txt")
      Dim Line As New GLine, Import As New GImport, Batch As New GBatch, n As Byte = 0
      File.WriteAllText(Path, Lines)
      For Each Sql As String In New String() {"DELETE FROM Line WHERE Code='TRL'", "DELETE FROM ColImp WHERE Line_Code='TRL'", "DELETE FROM Import WHERE Code='TRI'", "DELETE FROM Batch WHERE Code='TRB'", "DELETE FROM BatchImport WHERE Batch_Code='TRB'"}
         GGlobal.MDB.ExecuteQuery(Sql)
      Next
      Line.CompanyCode.Value = "01"
      Line.Code.Value = "TRL"
      Line.TypeImp = TypeImp
      Assert.True(Line.AddNew(True))
      For Each c As GColImp In Columns
         If Separated AndAlso n > 0 Then
            n = CByte(n + 1)
            Dim Sep As New GColImp
            Sep.CompanyCode.Value = "01"
            Sep.Line_Code.Value = "TRL"
            Sep.RefInfo_Code = ERefInfoCode.ERISeparator
            Sep.DefaultValue.Value = ";"
            Sep.Visible.Value = True
            Sep.NumOrder = n
            Assert.True(GGlobal.MColImp.AddNew(Sep, True))
         End If
         n = CByte(n + 1)
         c.CompanyCode.Value = "01"
         c.Line_Code.Value = "TRL"
         c.NumOrder = n
         Assert.True(GGlobal.MColImp.AddNew(c, True))
      Next
      Import.CompanyCode.Value = "01"
      Import.Code.Value = "TRI"
      Import.Line_Code.Value = "TRL"
      Import.FilePath.Value = Path
      Import.FilePathType = EFilePathType.EFPTFixed
      Import.FirstLineNumber = First
      Import.lastLineNumber = Last
      Import.DataOperation = Operation
      Assert.True(Import.AddNew(True))
      Batch.CompanyCode.Value = "01"
      Batch.Code.Value = "TRB"
      Batch.Atomicity = EAtomicity.EABatch
      Batch.AllowAutomatic.Value = True
      Batch.Simulation.Value = Simulation
      Batch.CultureName.Value = Culture
      Assert.True(Batch.AddNew(True) AndAlso GGlobal.MBatch.LinkImportToBatch(Batch, Import.Code, 1, True))
      Return Batch.Run()
   End Function

   Private Shared Function Field(ByVal Code As ERefInfoCode, Optional ByVal Length As Byte = 0, Optional ByVal Translation As String = "") As GColImp
      Dim c As New GColImp
      c.RefInfo_Code = Code
      c.Length = Length
      c.Translation_Code.Value = Translation
      c.Visible.Value = True
      Return c
   End Function

   Private Shared Function ClientName(ByVal Code As String) As String
      Dim Client As New GGCLient.GClient
      If Not GGCLient.GGCGlobal.GGC.FindClient(Company, New GBString(Code), Client) Then Return Nothing
      Return Client.Name.Value
   End Function

   <Fact>
   Public Sub ClientsOfSeparatedLinesAreInserted()
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000001;Martin" & vbCrLf & "900000002;Bernard" & vbCrLf, True, Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name)))
      Assert.Equal("Martin", ClientName("900000001"))
      Assert.Equal("Bernard", ClientName("900000002"))
   End Sub

   <Fact>
   Public Sub FixedLengthColumnsAreCutAtTheirLength()
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000003Durand" & vbCrLf, False, Field(ERefInfoCode.ERI_CLI_Code, 9), Field(ERefInfoCode.ERI_CLI_Name)))
      Assert.Equal("Durand", ClientName("900000003"))
   End Sub

   <Fact>
   Public Sub InsertOrUpdateUpdatesThenDeleteRemoves()
      Dim Columns() As GColImp = {Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name)}
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000004;Petit" & vbCrLf, True, Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name)))
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsertUpdate, "900000004;Grand" & vbCrLf, True, Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name)))
      Assert.Equal("Grand", ClientName("900000004"))
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDODelete, "900000004;Grand" & vbCrLf, True, Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name)))
      Assert.Null(ClientName("900000004"))
   End Sub

   ''' <summary>With the batch's atomicity, a line that fails (a client code must have 9 digits) undoes the lines before it.</summary>
   <Fact>
   Public Sub ABadLineRollsTheBatchBack()
      Assert.False(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000005;Good" & vbCrLf & "9005;Bad" & vbCrLf, True, Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name)))
      Assert.Null(ClientName("900000005"))
   End Sub

   <Fact>
   Public Sub InfoListsAreInserted()
      Dim List As New GData.GInfoList
      Assert.True(RunBatch(EImportType.EITInfoList, EDataOperation.EDOInsert, "TIL;Countries" & vbCrLf, True, Field(ERefInfoCode.ERI_IL_Code), Field(ERefInfoCode.ERI_IL_Label)))
      Assert.True(GData.GDGlobal.GD.FindInfoList(Company, New GBString("TIL"), List))
      Assert.Equal("Countries", List.Label.Value)
   End Sub
   <Fact>
   Public Sub ALineRangeReadsOnlyItsLines()
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000006;One" & vbCrLf & "900000007;Two" & vbCrLf & "900000008;Three" & vbCrLf, True, 2, 2, False, {Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name)}))
      Assert.Null(ClientName("900000006"))
      Assert.Equal("Two", ClientName("900000007"))
      Assert.Null(ClientName("900000008"))
   End Sub

   <Fact>
   Public Sub ASimulationWritesNothing()
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000009;Ghost" & vbCrLf, True, 1, 0, True, {Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name)}))
      Assert.Null(ClientName("900000009"))
   End Sub

   ''' <summary>A column with a translation stores the translated value.</summary>
   <Fact>
   Public Sub ATranslatedColumnStoresTheTranslation()
      Dim Translation As New GTranslation, Item As New GTranslationItem, Client As New GGCLient.GClient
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
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000010;Blanc;H" & vbCrLf, True, Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name), Field(ERefInfoCode.ERI_CLI_Sex, 0, "TRS")))
      Assert.True(GGCLient.GGCGlobal.GGC.FindClient(Company, New GBString("900000010"), Client))
      Assert.Equal("M", Client.Sex.Value)
   End Sub

   ''' <summary>A batch's culture reads the file's dates (day first in fr-FR).</summary>
   <Fact>
   Public Sub TheBatchCultureReadsTheDates()
      Dim Client As New GGCLient.GClient
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "900000011;Roux;15/12/1990" & vbCrLf, True, 1, 0, False, {Field(ERefInfoCode.ERI_CLI_Code), Field(ERefInfoCode.ERI_CLI_Name), Field(ERefInfoCode.ERI_CLI_BirthDate)}, "fr-FR"))
      Assert.True(GGCLient.GGCGlobal.GGC.FindClient(Company, New GBString("900000011"), Client))
      Assert.Equal(New Date(1990, 12, 15), Client.BirthDate.Value)
   End Sub
   ''' <summary>A column built by a builder (a constant and a counter, not read from the file) numbers the records; the
   ''' counter is saved.</summary>
   <Fact>
   Public Sub ABuilderNumbersTheRecordsAndKeepsItsCounter()
      Dim Builder As New GBuilder, Found As New GBuilder, Code As GColImp = Field(ERefInfoCode.ERI_CLI_Code)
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
      Code.Visible.Value = False
      Assert.True(RunBatch(EImportType.EITClient, EDataOperation.EDOInsert, "Alpha" & vbCrLf & "Beta" & vbCrLf, True, Code, Field(ERefInfoCode.ERI_CLI_Name)))
      Assert.Equal("Alpha", ClientName("900000020"))
      Assert.Equal("Beta", ClientName("900000021"))
      Assert.True(Found.Find(Company, New GBString("TRU")) AndAlso Found.GetAllItem())
      Assert.Equal(22, Found.ItemList.Item(2).CounterValue)
   End Sub
End Class

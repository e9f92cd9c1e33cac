''' <summary>
''' Each definition job of GGImport saved the way its screen saves it (inside GGlobal.MDB's transaction) and read
''' back through the GM* managers, as the screens read it; the order rules the screens rely on.
''' </summary>
<Collection("GGImport")>
Public Class DefinitionTests
   ''' <summary>
   ''' The collection fixture shared by the GGImport collection; it records whether the start
   ''' succeeded.
   ''' </summary>
   Private ReadOnly Fixture As GGImportFixture
   ''' <summary>
   ''' Company 01, the company the fixture starts with, used for every Find below.
   ''' </summary>
   Private Shared ReadOnly Company As New GBString("01")

   Public Sub New(ByVal Fixture As GGImportFixture)
      Me.Fixture = Fixture
      ' Fails each test at once when the fixture could not start, showing the system error as the
      ' message.
      Assert.True(Fixture.Started, GBGlobal.GB.Error.System)
   End Sub

   ''' <summary>
   ''' Builds a visible column of company 01 with its data code, position, default value and length.
   ''' The line code is left unset here; SaveLine fills it in.
   ''' </summary>
   Private Shared Function Column(ByVal Code As ERefInfoCode, ByVal NumOrder As Byte, ByVal DefaultValue As String, ByVal Length As Byte) As GColImp
      Dim c As New GColImp
      c.CompanyCode.Value = "01"
      c.RefInfo_Code = Code
      c.NumOrder = NumOrder
      c.DefaultValue.Value = DefaultValue
      c.Length = Length
      c.Visible.Value = True
      Return c
   End Function

   ''' <summary>frmLine's OK: the line, then its columns rewritten in one transaction.</summary>
   Private Shared Function SaveLine(ByVal Line As GLine) As Boolean
      ' AndAlso stops at the first failure: the transaction begins, the line is added, then the
      ' line's existing columns are deleted. That way the list being saved replaces them instead
      ' of adding to them.
      Dim ok As Boolean = GGlobal.MDB.BeginTransaction() AndAlso Line.AddNew(False) AndAlso GGlobal.MColImp.DeleteAllColImpFromLine(Line, False)
      ' ColImpList is indexed from 1 to Count.
      For i As Integer = 1 To Line.ColImpList.Count
         ' Each column takes its line's code before it is written.
         Line.ColImpList.Item(i).Line_Code.Value = Line.Code.Value
         ' Once ok is False, the remaining AddNew calls are skipped.
         ok = ok AndAlso GGlobal.MColImp.AddNew(Line.ColImpList.Item(i), False)
      Next
      ' The transaction ends with the overall result of the whole save.
      GGlobal.MDB.EndTransaction(ok)
      Return ok
   End Function

   <Fact>
   Public Sub LineWithColumnsIsReadBackInColumnOrder()
      Dim Line As New GLine, Found As New GLine
      Line.CompanyCode.Value = "01"
      Line.Code.Value = "TL1"
      Line.Label.Value = "Clients"
      Line.TypeImp = EImportType.EITClient
      ' Columns are added with NumOrder 3, 1, 2; the read-back below lists them as 1, 2, 3.
      Line.ColImpList.Add(Column(ERefInfoCode.ERI_CLI_Name, 3, "", 0))
      Line.ColImpList.Add(Column(ERefInfoCode.ERI_CLI_Code, 1, "", 9))
      Line.ColImpList.Add(Column(ERefInfoCode.ERISeparator, 2, ";", 0))
      Assert.True(SaveLine(Line))

      ' Found is a separate object, so every value checked below comes from the database.
      Assert.True(Found.Find(Company, New GBString("TL1")))
      Assert.Equal(EImportType.EITClient, Found.TypeImp)
      ' The columns are loaded by GetAllColImp, after Find.
      Assert.True(Found.GetAllColImp())
      Assert.Equal(3, Found.ColImpList.Count)
      ' Item 1 is the NumOrder 1 column, the client code of length 9. Item 2 is the ';' separator,
      ' and item 3 is the name.
      Assert.Equal(ERefInfoCode.ERI_CLI_Code, Found.ColImpList.Item(1).RefInfo_Code)
      Assert.Equal(9, CInt(Found.ColImpList.Item(1).Length))
      Assert.Equal(";", Found.ColImpList.Item(2).DefaultValue.Value)
      Assert.True(Found.ColImpList.Item(2).Visible.Value)
      Assert.Equal(ERefInfoCode.ERI_CLI_Name, Found.ColImpList.Item(3).RefInfo_Code)
   End Sub

   <Fact>
   Public Sub ImportWithTaskIsReadBack()
      Dim Import As New GImport, Task As New GTaskImp, Found As New GImport
      Import.CompanyCode.Value = "01"
      Import.Code.Value = "TI1"
      Import.Label.Value = "Clients file"
      Import.Line_Code.Value = "TL1"
      Import.FilePath.Value = "/tmp/clients.txt"
      Import.FilePathType = EFilePathType.EFPTFixed
      Import.DataOperation = EDataOperation.EDOInsertUpdate
      Import.FirstLineNumber = 2
      Task.CompanyCode.Value = "01"
      Task.TaskType = ETaskImpType.ETITDeteteFile
      Task.StartType = ETaskStartType.ETSTAfterRun
      Task.NumOrder = 1
      Import.TaskImpList.Add(Task)
      ' The import and its task list are saved inside one transaction, which is ended with True.
      Assert.True(GGlobal.MDB.BeginTransaction() AndAlso Import.AddNew(False) AndAlso Import.SaveAllTask(False))
      GGlobal.MDB.EndTransaction(True)

      Assert.True(Found.Find(Company, New GBString("TI1")))
      Assert.Equal("TL1", Found.Line_Code.Value)
      Assert.Equal("/tmp/clients.txt", Found.FilePath.Value)
      Assert.Equal(EDataOperation.EDOInsertUpdate, Found.DataOperation)
      ' FirstLineNumber is a Short, hence 2S.
      Assert.Equal(2S, Found.FirstLineNumber)
      Assert.True(Found.GetAllTaskImp())
      Assert.Equal(1, Found.TaskImpList.Count)
      Assert.Equal(ETaskStartType.ETSTAfterRun, Found.TaskImpList.Item(1).StartType)
      ' An undefined code, TI9, is not found.
      Assert.False(New GImport().Find(Company, New GBString("TI9")))
   End Sub

   ''' <summary>frmBatch links the grid's imports 1, 2, 3...; the run reads them back in that order.</summary>
   <Fact>
   Public Sub BatchReadsItsImportsInLinkOrder()
      Dim Batch As New GBatch, Found As New GBatch, Import As New GImport
      Batch.CompanyCode.Value = "01"
      Batch.Code.Value = "TB1"
      Batch.Label.Value = "Nightly"
      Batch.Atomicity = EAtomicity.EAImport
      Batch.AllowAutomatic.Value = True
      ' TI2 is linked as 1 and TI3 as 2, before either import exists.
      Assert.True(GGlobal.MDB.BeginTransaction() AndAlso Batch.AddNew(False) _
         AndAlso GGlobal.MBatch.LinkImportToBatch(Batch, New GBString("TI2"), 1, False) _
         AndAlso GGlobal.MBatch.LinkImportToBatch(Batch, New GBString("TI3"), 2, False))
      GGlobal.MDB.EndTransaction(True)
      ' The imports are created in reverse order, TI3 first, so the read order can only come from
      ' the link numbers.
      For Each Code As String In New String() {"TI3", "TI2"}
         Dim i As New GImport
         i.CompanyCode.Value = "01"
         i.Code.Value = Code
         i.Line_Code.Value = "TL1"
         Assert.True(i.AddNew(True))
      Next

      Assert.True(Found.Find(Company, New GBString("TB1")))
      Assert.True(Found.AllowAutomatic.Value)
      Assert.Equal(CInt(EAtomicity.EAImport), CInt(Found.Atomicity))
      ' The batch's first import is TI2, then TI3. After that FindNextImportFromBatch returns
      ' False, at the end of the links.
      Assert.True(GGlobal.MImport.FindFirstImportFromBatch(Found, Import))
      Assert.Equal("TI2", Import.Code.Value)
      Assert.True(GGlobal.MImport.FindNextImportFromBatch(Import))
      Assert.Equal("TI3", Import.Code.Value)
      Assert.False(GGlobal.MImport.FindNextImportFromBatch(Import))
   End Sub

   ''' <summary>A value without an item of its own takes the "&lt;DEFAULT&gt;" item; an empty one "&lt;EMPTY&gt;".</summary>
   <Fact>
   Public Sub TranslationFallsBackToItsDefaultItem()
      Dim Translation As New GTranslation, Found As New GTranslation, Result As String = ""
      Translation.CompanyCode.Value = "01"
      Translation.Code.Value = "TT1"
      Translation.Label.Value = "Sex"
      Translation.RefInfo_Code = ERefInfoCode.ERI_CLI_Sex
      Assert.True(Translation.AddNew(True))
      ' Two items: H translates to M, and the TRANS_DEFAULT item translates to F.
      For Each Pair As String() In New String()() {New String() {"H", "M"}, New String() {TRANS_DEFAULT, "F"}}
         Dim Item As New GTranslationItem
         Item.CompanyCode.Value = "01"
         Item.Translation_Code.Value = "TT1"
         Item.Val.Value = Pair(0)
         Item.ValTrans.Value = Pair(1)
         Assert.True(GGlobal.MTranslationItem.AddNew(Item, True))
      Next

      Assert.True(Found.Find(Company, New GBString("TT1")))
      ' H has its own item and gives M.
      Assert.True(Found.Translate("H", Result))
      Assert.Equal("M", Result)
      ' X has no item, so Translate falls back to the default item and gives F, still returning
      ' True.
      Assert.True(Found.Translate("X", Result))
      Assert.Equal("F", Result)
   End Sub

   <Fact>
   Public Sub BuilderItemsAreReadBackInOrder()
      Dim Builder As New GBuilder, Found As New GBuilder
      Builder.CompanyCode.Value = "01"
      Builder.Code.Value = "TU1"
      Builder.Label.Value = "Client codes"
      ' Item 1 is the constant CL and item 2 a counter starting at 41, with step 1 and format
      ' 0000. Both items carry all these values, and each is checked only on the value of its own
      ' type.
      For i As Integer = 1 To 2
         Dim Item As New GBuilderItem
         Item.CompanyCode.Value = "01"
         Item.NumOrder = CByte(i)
         Item.ItemType = If(i = 1, EBuilderItemType.EBITConstValue, EBuilderItemType.EBITCounter)
         Item.ConstValue.Value = If(i = 1, "CL", "")
         Item.CounterValue = 41
         Item.CounterStep = 1
         Item.CounterFormat.Value = "0000"
         Builder.ItemList.Add(Item)
      Next
      ' The builder and its items are saved in one transaction.
      Assert.True(GGlobal.MDB.BeginTransaction() AndAlso Builder.AddNew(False) AndAlso Builder.SaveAllItem(False))
      GGlobal.MDB.EndTransaction(True)

      Assert.True(Found.Find(Company, New GBString("TU1")))
      ' GetAllItem loads the items, and they come back in NumOrder order.
      Assert.True(Found.GetAllItem())
      Assert.Equal(2, Found.ItemList.Count)
      Assert.Equal(EBuilderItemType.EBITConstValue, Found.ItemList.Item(1).ItemType)
      Assert.Equal("CL", Found.ItemList.Item(1).ConstValue.Value)
      Assert.Equal(EBuilderItemType.EBITCounter, Found.ItemList.Item(2).ItemType)
      Assert.Equal(41, Found.ItemList.Item(2).CounterValue)
   End Sub

   ''' <summary>
   ''' The item form's types as it saves them: "Field part" (EBITField) with the field number it shows, in CounterValue,
   ''' and "Field linked" (EBITFirstLetter), which takes part of the built field's own value; GMBuilder builds from both.
   ''' </summary>
   <Fact>
   Public Sub BuilderFieldItemsOfTheItemFormBuildFromTheirFields()
      Dim Builder As New GBuilder, Found As New GBuilder, Line As New GLine, Field As GColImp
      Builder.CompanyCode.Value = "01"
      Builder.Code.Value = "TU2"
      ' Two items with NumOrder 1 and 2. The first is a field part pointing at field 1 through
      ' CounterValue; the second is a field-linked item with CounterValue 0. Both take 3
      ' characters from position 2.
      For Each Type As EBuilderItemType In New EBuilderItemType() {EBuilderItemType.EBITField, EBuilderItemType.EBITFirstLetter}
         Dim Item As New GBuilderItem
         Item.CompanyCode.Value = "01"
         Item.NumOrder = CByte(Builder.ItemList.Count + 1)
         Item.ItemType = Type
         Item.CounterValue = If(Type = EBuilderItemType.EBITField, 1, 0)
         Item.FirstPartial = 2
         Item.NbPartial = 3
         Builder.ItemList.Add(Item)
      Next
      Assert.True(GGlobal.MDB.BeginTransaction() AndAlso Builder.AddNew(False) AndAlso Builder.SaveAllItem(False))
      GGlobal.MDB.EndTransaction(True)
      ' The line exists only in memory. Column 1 holds the extracted client code, and column 2,
      ' the name, is the field being built.
      Line.ColImpList.Add(Column(ERefInfoCode.ERI_CLI_Code, 1, "", 9))
      Line.ColImpList.Add(Column(ERefInfoCode.ERI_CLI_Name, 2, "", 0))
      Line.ColImpList.Item(1).ExtractedValue.Value = "123456789"
      Field = Line.ColImpList.Item(2)
      Field.ExtractedValue.Value = "Dupont"

      Assert.True(Found.Find(Company, New GBString("TU2")) AndAlso Found.GetAllItem())
      Assert.True(GGlobal.MBuilder.BuildValue(Found, Line, Field))
      ' Traced: 3 characters from position 2 of field 1's 123456789 give 234, and the same from
      ' the built field's own Dupont give upo. Joined in item order, they make 234upo.
      Assert.Equal("234upo", Field.Value.Value)
   End Sub
End Class

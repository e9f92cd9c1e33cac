''' <summary>
''' Starts GGImport as GMain does for company 01, cashier C1 and cash desk D1 of the seed rows (the suite's
''' database must be running: ./test.sh sources db/env.sh) and removes the definitions the tests write.
''' </summary>
Public Class GGImportFixture
   Implements IDisposable
   Public ReadOnly Started As Boolean

   Public Sub New()
      Dim Global_ As New GGImportGlobal
      Dim Cashier As New GData.GCashier, CashDesk As New GData.GCashDesk, Company As New GData.GCompany
      Started = GBGlobal.GB.Init(True) AndAlso Global_.GGIMP.Init(False) _
         AndAlso GData.GDGlobal.GD.FindCompany(New GBString("01"), Company) _
         AndAlso Cashier.FindBy("CompanyCode", "01", "Code", "C1") AndAlso CashDesk.FindBy("CompanyCode", "01", "Code", "D1")
      Global_.GGIMP.InitAfterConnect(Cashier, CashDesk, Company)
      Dispose()
   End Sub

   ''' <summary>Removes the definitions (codes T...) and the business rows (codes T..., 9...) that the tests write.</summary>
   Public Sub Dispose() Implements IDisposable.Dispose
      If Not Started Then Return
      GData.GDGlobal.GD.MDB.ExecuteQuery("DELETE FROM Client WHERE Code LIKE '9%'")
      For Each Sql As String In New String() {"InfoList WHERE Code LIKE 'T%'", "InfoListItem WHERE InfoList_Code LIKE 'T%'", "ContractCustomer WHERE Code LIKE 'T%'", "Family WHERE Code LIKE 'T%'", "Member WHERE Family_Code LIKE 'T%'", "BadgeHisto WHERE NumBadge LIKE 'T%'", "COrder WHERE Code LIKE '9999%'", "SOOrder WHERE Order_Code LIKE '9999%'", "SMIOrder WHERE Order_Code LIKE '9999%'", "PaymentOrder WHERE Code LIKE '9999%'", "SOperation WHERE ExternalRef LIKE 'T%'", "SSaleMoreInfo WHERE Info LIKE 'T%'", "SPaymentMoreInfo WHERE Info LIKE 'T%'"}
         GData.GDGlobal.GD.MDB.ExecuteQuery("DELETE FROM " & Sql)
      Next
      For Each Table As String In New String() {"Batch", "Import", "Line", "Translation", "Builder"}
         GGlobal.MDB.ExecuteQuery("DELETE FROM " & Table & " WHERE CompanyCode='01' AND Code LIKE 'T%'")
      Next
      For Each Link As String In New String() {"BatchImport WHERE Batch_Code", "TaskImp WHERE Import_Code", "ColImp WHERE Line_Code", "TranslationItem WHERE Translation_Code", "BuilderItem WHERE Builder_Code"}
         GGlobal.MDB.ExecuteQuery("DELETE FROM " & Link & " LIKE 'T%'")
      Next
   End Sub
End Class

<CollectionDefinition("GGImport")>
Public Class GGImportCollection
   Implements ICollectionFixture(Of GGImportFixture)
End Class

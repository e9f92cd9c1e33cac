Option Strict Off
Option Explicit On
''' <summary>
''' The start of the import tool, doing the cash desk program's login part: GGImport CompanyCode CashierCode
''' CashDeskCode [BatchCode | /Import | /Line | /Builder | /Translation]. The three codes are looked up in the
''' business database; a refused login is shown in a message box (on the console in an automatic run). Without a
''' fourth argument the batch list opens; with a batch code, that batch runs without a window (it must allow
''' automatic runs) and the exit code tells whether it succeeded; with a list's name, that list opens, as the cash
''' desk's menu opens it.
''' </summary>
Module GMain
    Public Function Main(ByVal Args() As String) As Integer
        Dim Global_ As New GGImportGlobal
        Dim List As String = If(Args.Length > 3 AndAlso Args(3).StartsWith("/"), Args(3).ToLower(), "")
        Dim Automatic As Boolean = Args.Length > 3 AndAlso List = ""
        Dim Cashier As New GData.GCashier
        Dim CashDesk As New GData.GCashDesk
        Dim Company As New GData.GCompany

        If Args.Length < 3 OrElse Array.IndexOf(New String() {"", "/import", "/line", "/builder", "/translation"}, List) < 0 Then
            Console.Error.WriteLine("GGImport CompanyCode CashierCode CashDeskCode [BatchCode | /Import | /Line | /Builder | /Translation]")
            Return 2
        End If
        Application.EnableVisualStyles()
        If Not GBasicGBGlobal_definst.GB.Init(True) OrElse Not Global_.GGIMP.Init(Automatic) Then Return Fail(Automatic)
        If Not GDataGDGlobal_definst.GD.FindCompany(New GBasic.GBString(Args(0)), Company) _
           OrElse Not Cashier.FindBy("CompanyCode", Args(0), "Code", Args(1)) _
           OrElse Not CashDesk.FindBy("CompanyCode", Args(0), "Code", Args(2)) Then
            GBasicGBGlobal_definst.GB.Error.InitWithString("Unknown company, cashier or cash desk: " & String.Join(" ", Args, 0, 3), GBasic.GDeclaration.EErrorLevel.ERLFatal, "GMain", "Main")
            Return Fail(Automatic)
        End If
        Global_.GGIMP.InitAfterConnect(Cashier, CashDesk, Company)
        If Automatic Then Return If(Global_.GGIMP.RunAutomatic(Args(3)), 0, 1)
        Select Case List
            Case "/import" : Global_.GGIMP.ShowImportList()
            Case "/line" : Global_.GGIMP.ShowLineList()
            Case "/builder" : Global_.GGIMP.ShowBuilderList()
            Case "/translation" : Global_.GGIMP.ShowTranslationList()
            Case Else
                Global_.GGIMP.frmMain = New frmBatchList
                Application.Run(Global_.GGIMP.frmMain)
        End Select
        Return 0
    End Function

    Private Function Fail(ByVal Automatic As Boolean) As Integer
        Dim e As GBasic.GError = GBasicGBGlobal_definst.GB.Error
        If Automatic Then
            Console.Error.WriteLine(e.message.Message & If(e.System = e.message.Message, "", " " & e.System))
        Else
            GUI.GErrorMessage.Display(e)
        End If
        Return 1
    End Function
End Module

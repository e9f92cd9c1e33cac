Option Strict Off
Option Explicit On
''' <summary>
''' The start of the import tool, doing the cash desk program's login part: GGImport CompanyCode CashierCode
''' CashDeskCode [BatchCode]. The three codes are looked up in the business database. Without a batch code the
''' batch list opens; with one, that batch runs without a window (it must allow automatic runs) and the exit
''' code tells whether it succeeded.
''' </summary>
Module GMain
    Public Function Main(ByVal Args() As String) As Integer
        Dim Global_ As New GGImportGlobal
        Dim Automatic As Boolean = Args.Length > 3
        Dim Cashier As New GData.GCashier
        Dim CashDesk As New GData.GCashDesk
        Dim Company As New GData.GCompany

        If Args.Length < 3 Then
            Console.Error.WriteLine("GGImport CompanyCode CashierCode CashDeskCode [BatchCode]")
            Return 2
        End If
        Application.EnableVisualStyles()
        If Not GBasicGBGlobal_definst.GB.Init(True) OrElse Not Global_.GGIMP.Init(Automatic) Then Return Fail()
        If Not GDataGDGlobal_definst.GD.FindCompany(New GBasic.GBString(Args(0)), Company) _
           OrElse Not Cashier.FindBy("CompanyCode", Args(0), "Code", Args(1)) _
           OrElse Not CashDesk.FindBy("CompanyCode", Args(0), "Code", Args(2)) Then
            GBasicGBGlobal_definst.GB.Error.InitWithString("Unknown company, cashier or cash desk: " & String.Join(" ", Args, 0, 3), GBasic.GDeclaration.EErrorLevel.ERLFatal, "GMain", "Main")
            Return Fail()
        End If
        Global_.GGIMP.InitAfterConnect(Cashier, CashDesk, Company)
        If Automatic Then Return If(Global_.GGIMP.RunAutomatic(Args(3)), 0, 1)
        Global_.GGIMP.frmMain = New frmBatchList
        Application.Run(Global_.GGIMP.frmMain)
        Return 0
    End Function

    Private Function Fail() As Integer
        Dim e As GBasic.GError = GBasicGBGlobal_definst.GB.Error
        Console.Error.WriteLine(e.message.Message & " " & e.System)
        Return 1
    End Function
End Module

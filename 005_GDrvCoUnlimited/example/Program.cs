using System;
using System.Windows.Forms;
using GDevice;
using GDrvCoUnlimited;

// Does the cash-desk program's part, which is not here: creates the driver for a Coder Unlimited on the
// simulated Co460 (stubs/Co460), connects it and shows its configuration-and-test dialog as a modal dialog.
// Arguments: [1S|3S|CUBE] [noconfig]
static class Program
{
    [STAThread]
    static int Main(string[] args)
    {
        GBasic.GBGlobal.GB.Init(true);
        int next = args.Length > 0 && args[0] != "noconfig" ? 1 : 0;
        string model = next == 1 ? args[0] : "3S";
        if (Array.IndexOf(new[] { "1S", "3S", "CUBE" }, model) < 0)
        {
            Console.Error.WriteLine("Unknown model " + model + ": give 1S, 3S or CUBE");
            return 1;
        }
        var type = model == "CUBE" ? GDeclaration.EPrinterType.GCoderCUBE
            : model == "1S" ? GDeclaration.EPrinterType.GCoderUnlimited1S : GDeclaration.EPrinterType.GCoderUnlimited3S;
        var driver = new GGDrvCoUnlimited(new GPrinter("CO1", new GPrinterType(type, "Coder Unlimited " + model)));
        driver.ConnectCoder(3);
        using (var dialog = new frmConfigAndTest(driver, allowConfig: Array.IndexOf(args, "noconfig") < 0))
            dialog.ShowDialog();
        return 0;
    }
}

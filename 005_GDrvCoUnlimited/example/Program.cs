using System;
using System.Windows.Forms;
using GDevice;
using GDrvCoUnlimited;

// Does the cash-desk program's part, which is not here: creates the driver for a Coder Unlimited on the
// simulated Co460 (stubs/Co460), connects it and opens its configuration-and-test dialog.
// Arguments: [1S|3S|CUBE] [noconfig]
static class Program
{
    [STAThread]
    static void Main(string[] args)
    {
        GBasic.GBGlobal.GB.Init(true);
        string model = args.Length > 0 ? args[0] : "3S";
        var type = model == "CUBE" ? GDeclaration.EPrinterType.GCoderCUBE
            : model == "1S" ? GDeclaration.EPrinterType.GCoderUnlimited1S : GDeclaration.EPrinterType.GCoderUnlimited3S;
        var driver = new GGDrvCoUnlimited(new GPrinter("CO1", new GPrinterType(type, "Coder Unlimited " + model)));
        driver.ConnectCoder(3);
        Application.Run(new frmConfigAndTest(driver, allowConfig: Array.IndexOf(args, "noconfig") < 0));
    }
}

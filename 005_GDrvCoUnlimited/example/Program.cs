using System;
using System.Windows.Forms;
using GDevice;
using GDrvCoUnlimited;
using TorvoZo.Oss.Devices;

// Does the cash-desk program's part, which is not here: creates the driver for a Coder Unlimited on the
// simulated Co460 (stubs/Co460), connects it and shows its configuration-and-test dialog as a modal dialog,
// or feeds N tickets from the chained stacks 1 to 3 (the sale path) and tells where each came from.
// Arguments: [1S|3S|CUBE] [noconfig | feed N]
static class Program
{
    [STAThread]
    static int Main(string[] args)
    {
        GBasic.GBGlobal.GB.Init(true);
        int next = args.Length > 0 && args[0] != "noconfig" && args[0] != "feed" ? 1 : 0;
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
        if (args.Length > next && args[next] == "feed")
            return Feed(driver, args.Length > next + 1 ? int.Parse(args[next + 1]) : 1);
        using (var dialog = new frmConfigAndTest(driver, allowConfig: Array.IndexOf(args, "noconfig") < 0))
            dialog.ShowDialog();
        return 0;
    }

    /// <summary>Feeds the tickets one by one to the coder and ejects them; stops when every stack is empty.</summary>
    static int Feed(GGDrvCoUnlimited driver, int count)
    {
        var texts = new GBasic.GMMessage();
        texts.Init(System.IO.Path.Combine(GBasic.GBGlobal.GB.GPath, "msg", "GDrvCoUnlimited.msg"));
        for (int i = 1; i <= count; i++)
        {
            try
            {
                driver.GetTicket(GDeclaration.EPaperSource.StackWL, 0, 1, false);
            }
            catch (DeviceException e)
            {
                Console.WriteLine("ticket " + i + ": stopped, every stack is empty (" + e.Error + ": " + e.Message + ")");
                return 1;
            }
            Console.WriteLine("ticket " + i + ": serial " + driver.co460.CurrentTicket.SerialNumber + " from " + texts.FindMessage((int)MessageSet.gco_TransportPosition, (int)driver.co460.CurrentTicket.Source));
            driver.co460.CleanOut(Co460.TransportPosition.NoPosition, Co460.CleanOutOptions.NoOptionsSelected, false);
        }
        return 0;
    }
}

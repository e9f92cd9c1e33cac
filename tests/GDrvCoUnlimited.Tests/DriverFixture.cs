/*
 * Builds, for each test, a GGDrvCoUnlimited on a simulated Co460 inside a fresh temp folder
 * holding copied message files, and connects the coder. Open and OpenTests show its dialog;
 * Dispose disposes the dialog and deletes the folder.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using GDevice;
using TorvoZo.Oss.Devices;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace GDrvCoUnlimited.Tests
{
    /// <summary>
    /// The driver on the simulated Co460 as the cash desk creates it, on a private runtime folder, with
    /// its dialog shown (under Xvfb).
    /// </summary>
    public class DriverFixture : IDisposable
    {
        /// <summary>
        /// xUnit creates a new instance per test, so each test gets its own folder; "N" gives 32
        /// hex digits without hyphens.
        /// </summary>
        protected readonly string Root = Path.Combine(Path.GetTempPath(), "gdrvco-" + Guid.NewGuid().ToString("N"));
        protected readonly GGDrvCoUnlimited Driver;
        protected frmConfigAndTest Form;

        protected Co460 Device => Driver.co460;
        protected string IniFile => Path.Combine(Root, "ini", "GDrvCoUnlimited.ini");
        protected string Log => Form.txtDisplay.Text;

        public DriverFixture() : this(GDeclaration.EPrinterType.GCoderUnlimited3S) { }

        protected DriverFixture(GDeclaration.EPrinterType type)
        {
            // SUITE_RUNTIME must name a folder whose msg subfolder holds both message files; if it
            // is unset, Path.Combine throws ArgumentNullException.
            string repo = Environment.GetEnvironmentVariable("SUITE_RUNTIME");
            Directory.CreateDirectory(Path.Combine(Root, "ini"));
            Directory.CreateDirectory(Path.Combine(Root, "msg"));
            foreach (string msg in new[] { "GDrvCoUnlimited.msg", "GUI.msg" })
                File.Copy(Path.Combine(repo, "msg", msg), Path.Combine(Root, "msg", msg));
            // GB.GPath is process-wide, which is why the assembly attribute above turns parallel
            // test runs off.
            GBasic.GBGlobal.GB.GPath = Root;
            Driver = new GGDrvCoUnlimited(new GPrinter("CO1", new GPrinterType(type, "Coder Unlimited")));
            Driver.ConnectCoder(3);
        }

        protected void Open(bool allowConfig = true)
        {
            Form = new frmConfigAndTest(Driver, allowConfig);
            Form.Show();
            // DoEvents lets the form's pending load and layout messages run before a test reads
            // its controls.
            Application.DoEvents();
        }

        /// <summary>Opens the Tests tab with the source of this label chosen.</summary>
        protected void OpenTests(string source = "Print unit (front)")
        {
            Open();
            Form.SSTab1.SelectedTab = Form._SSTab1_TabPage1;
            // The source is chosen by its shown text; a label not in the list gives IndexOf -1,
            // which leaves nothing selected.
            Form.cmbSource.SelectedIndex = Form.cmbSource.Items.Cast<object>().Select(i => i.ToString()).ToList().IndexOf(source);
            Application.DoEvents();
        }

        public void Dispose()
        {
            Form?.Dispose();
            Directory.Delete(Root, true);
        }
    }
}

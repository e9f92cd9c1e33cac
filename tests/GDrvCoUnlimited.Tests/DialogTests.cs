/*
 * Each test opens frmConfigAndTest on the fixture's simulated Co460, clicks buttons through
 * PerformClick, and then checks the device's state, the driver's ini file or the dialog's text
 * log.
 */
using System.IO;
using GBasic;
using GDevice;
using TorvoZo.Oss.Devices;
using Xunit;
using TP = TorvoZo.Oss.Devices.Co460.TransportPosition;

namespace GDrvCoUnlimited.Tests
{
    /// <summary>The jobs of the dialog frmConfigAndTest, each through its button.</summary>
    public class DialogTests : DriverFixture
    {
        [Fact]
        public void OkSavesTheParametersToTheDriversFile()
        {
            Open();
            Form.chkHiSpeedEject.Checked = true;
            Form.chkRecycleStack2.Checked = true;
            Form.cmdOK.PerformClick();
            // A fresh GParam reads the ini back, so only what cmdOK wrote counts; the untouched
            // RecycleStack1 comes back false.
            var saved = new GParam(new GConfig(IniFile, true));
            Assert.True(saved.HiSpeedEject && saved.RecycleStack2);
            Assert.False(saved.RecycleStack1);
        }

        [Fact]
        public void DefaultValuesShowAFreshParameterSet()
        {
            Open();
            Form.chkRecycleUp.Checked = true;
            Form.chkDeleteExpiredLevels.Checked = false;
            // The reset puts RecycleUp back to false and DeleteExpiredLevels back to true, unlike
            // a missing key in a file, which reads false.
            Form.cmdDefault.PerformClick();
            Assert.False(Form.chkRecycleUp.Checked);
            Assert.True(Form.chkDeleteExpiredLevels.Checked);
        }

        [Fact]
        public void WithoutConfigRightsOnlyTheTestsTabIsLeftAndOkIsOff()
        {
            Open(allowConfig: false);
            Assert.Single(Form.SSTab1.TabPages);
            Assert.False(Form.cmdOK.Enabled);
        }

        [Fact]
        public void ReadShowsTheTicketsSerialAndLayersAndKeepsItInside()
        {
            OpenTests("Stack 1");
            // Reading from stack 1 takes one of its ten tickets and leaves it at the print unit.
            // It logs the serial as DirectoryDescriptor renders it with a Luhn number.
            Form.cmdRead.PerformClick();
            Co460.Ticket ticket = Device.CurrentTicket;
            Assert.Equal(TP.PrintUnit, ticket.Position);
            Assert.Contains(new GKDLibCS.DirectoryDescriptor(ticket.SerialNumber).ToStringWithLuhnNumber(), Log);
            Assert.Equal(9, Device.TicketCount(TP.Stacker1));
        }

        [Fact]
        public void ReadOfTheRetractionSourceReadsTheHeldTicketsLayers()
        {
            // The layer added to the held ticket should show in the log as "Level 1: 5 - 42": its
            // layer, application and company numbers in that order. No ticket is drawn in.
            Device.ExternalTicket.Layers.Add(new Bll4.Layer { LayerNumber = 1, ApplicationNumber = 5, CompanyNumber = 42 });
            OpenTests("Retraction (top)");
            Form.cmdRead.PerformClick();
            Assert.Contains("Level 1: 5 - 42", Log);
            Assert.Null(Device.CurrentTicket);
        }

        [Fact]
        public void ReadAllEjectsEveryTicketOfTheStackAndEndsOnTheEmptyStack()
        {
            // Three tickets are loaded, so ReadAll has to eject exactly three before it reports
            // the empty stack.
            Device.LoadTickets(TP.Stacker2, 3);
            OpenTests("Stack 2");
            Form.cmdReadAll.PerformClick();
            Assert.Equal(3, Device.Ejected.Count);
            Assert.Contains("is empty", Log);
        }

        [Fact]
        public void PrintTestPrintsThePatternAndEraseClearsIt()
        {
            OpenTests();
            Form.cmdPrintTest.PerformClick();
            // The pattern text ends in the firmware version. Erase then sets Print to null while
            // the ticket stays at the print unit.
            Assert.Equal("Test pattern: version " + Device.FirmwareVersion, Device.CurrentTicket.Print);
            Form.cmdErase.PerformClick();
            Assert.Null(Device.CurrentTicket.Print);
            Assert.Equal(TP.PrintUnit, Device.CurrentTicket.Position);
        }

        [Fact]
        public void EjectTakesTheTicketOut()
        {
            OpenTests();
            Form.cmdPrintTest.PerformClick();
            Co460.Ticket ticket = Device.CurrentTicket;
            Form.cmdEject.PerformClick();
            Assert.Null(Device.CurrentTicket);
            // Assert.Same checks that the very ticket object moved to the Ejected list.
            Assert.Same(ticket, Device.Ejected[0]);
        }

        [Fact]
        public void ReadBarcodeShowsTheTicketsBarcodeAfterSendingTheConfiguration()
        {
            OpenTests();
            Form.chkReadInfraredBarCode.Checked = true;
            // The D10 format pads the serial to ten digits, e.g. 42 becomes 0000000042.
            // InfraredBarCode set on the device shows the checkbox setting was sent before the
            // read.
            Form.cmdReadBarCode.PerformClick();
            Assert.Contains(Device.CurrentTicket.SerialNumber.ToString("D10"), Log);
            Assert.True(Device.InfraredBarCode);
        }

        [Fact]
        public void CleanHeadRunsItsRoundTripsAndSaysDone()
        {
            OpenTests();
            // After its round trips, the cleaning ticket ends back at the print unit.
            Form.cmdCleanHead.PerformClick();
            Assert.Contains("Clean head : Done", Log);
            Assert.Equal(TP.PrintUnit, Device.CurrentTicket.Position);
        }

        [Fact]
        public void VersionsShowTheFirmwareAndClearEmptiesTheLog()
        {
            OpenTests();
            Form.cmdVersions.PerformClick();
            Assert.Contains("Co460 2.14, RF Bll4 1.05", Log);
            Form.cmdClear.PerformClick();
            Assert.Equal("", Log);
        }

        [Fact]
        public void ScanHardwareTakesTheNewPresenceBits()
        {
            OpenTests("Stack 1");
            Assert.True(Form.cmdRead.Enabled);
            // The AP bit is cleared on the device itself; the dialog learns of it through
            // cmdScanHardware, after which Read is off for stack 1.
            Device.Utilisation &= ~Co460.UtilisationBits.AP;
            Form.cmdScanHardware.PerformClick();
            Assert.False(Form.cmdRead.Enabled);
            Assert.Contains("Scan hardware : Success", Log);
        }

        [Fact]
        public void FirmwareUpdateLoadsTheFileIntoTheCoder()
        {
            string file = Path.Combine(Root, "Co460 2.20.bin");
            File.WriteAllBytes(file, new byte[] { 1, 2, 3 });
            // The version is taken from the file name without its extension, "Co460 2.20"; an
            // empty file makes the update return false.
            Assert.True(frmFirmwareUpdate.UpdateSingleFirmware(Driver, new GFirmwareUpdate(file)));
            Assert.Equal("Co460 2.20", Device.FirmwareVersion);
            File.WriteAllBytes(file, new byte[0]);
            Assert.False(frmFirmwareUpdate.UpdateSingleFirmware(Driver, new GFirmwareUpdate(file)));
        }
    }
}

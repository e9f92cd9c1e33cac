/*
 * Tests the rules under the dialog and ticket feeding on the simulated device: saving and loading
 * GParam, automatic recycling per source, failover between chained stacks, cutting options for
 * fanfold batches, and which sources and controls the dialog offers. OneTrayTests repeats one
 * dialog check for a printer type without trays.
 */
using System;
using System.Linq;
using GBasic;
using GDevice;
using TorvoZo.Oss.Devices;
using Xunit;
using CoderUnlimited = GDevice.CoderFamily.CoderUnlimited;
using EPaperSource = GDevice.GDeclaration.EPaperSource;
using TP = TorvoZo.Oss.Devices.Co460.TransportPosition;

namespace GDrvCoUnlimited.Tests
{
    /// <summary>The rules that the dialog's jobs and the ticket feeding rest on.</summary>
    public class RuleTests : DriverFixture
    {
        [Fact]
        public void SaveAsAndLoadFromKeepEveryParameterAndMissingKeysReadFalse()
        {
            string file = System.IO.Path.Combine(Root, "user.cfg");
            var p = new GParam { RecycleUp = true, RecycleStack3 = true, DeleteExpiredLevels = false, ReadInfraredBarCode = true };
            p.Save(new GConfig(file, true));
            var loaded = new GParam(new GConfig(file, true));
            Assert.Equal(new[] { true, false, false, false, true, false, true, false },
                new[] { loaded.RecycleUp, loaded.RecycleFront, loaded.RecycleStack1, loaded.RecycleStack2, loaded.RecycleStack3, loaded.DeleteExpiredLevels, loaded.ReadInfraredBarCode, loaded.HiSpeedEject });
            // A file with no keys reads DeleteExpiredLevels as false, although cmdDefault in the
            // dialog sets it true.
            Assert.False(new GParam(new GConfig(System.IO.Path.Combine(Root, "none.cfg"), true)).DeleteExpiredLevels);
        }

        [Fact]
        public void AutoRecycleFollowsTheFlagOfTheSourcesStack()
        {
            // The flags are saved to the driver's own config, so IsAutoRecycle reads them. With
            // only RecycleStack1 and RecycleUp set, the two chained sources answer true while
            // Stack2A and Front answer false.
            new GParam { RecycleStack1 = true, RecycleUp = true }.Save(_ConfigOfDriver());
            Assert.True(Driver.IsAutoRecycle(EPaperSource.BeCo_SR));
            Assert.True(Driver.IsAutoRecycle(EPaperSource.TaCoHSR));
            Assert.False(Driver.IsAutoRecycle(EPaperSource.Stack2A));
            Assert.False(Driver.IsAutoRecycle(EPaperSource.Front));
        }

        private GConfig _ConfigOfDriver() => Driver._config;

        [Fact]
        public void ChainedStacksFailOverOnAnEmptyStackOrADoubleFeed()
        {
            // Stacker 1 is emptied, so BeCoSR falls through to stacker 2, leaving 9 tickets there.
            Device.LoadTickets(TP.Stacker1, 0);
            Driver.GetTicket(EPaperSource.BeCoSR, 0, 1, false);
            Assert.Equal(9, Device.TicketCount(TP.Stacker2));
            // CleanOut clears the ticket inside, so the next request cannot reuse it and has to
            // feed a new one.
            Device.CleanOut(TP.NoPosition, Co460.CleanOutOptions.NoOptionsSelected, false);
            // With a double feed on stacker 2, BeCo_SR moves on: stacker 2 keeps its 9, stacker 3
            // gives one, and the ticket reaches the coder.
            Device.SimulateDoubleFeed(TP.Stacker2);
            Driver.GetTicket(EPaperSource.BeCo_SR, 0, 1, false);
            Assert.Equal(9, Device.TicketCount(TP.Stacker2));
            Assert.Equal(9, Device.TicketCount(TP.Stacker3));
            Assert.Equal(TP.Coder, Device.CurrentTicket.Position);
        }

        [Fact]
        public void ChainedStacksAllEmptyPassTheErrorOnAndTryEveryStackAgainNextTime()
        {
            Device.LoadTickets(TP.Stacker1, 0);
            Device.LoadTickets(TP.Stacker2, 0);
            // With both stacks empty, the StackEmpty DeviceException reaches the caller.
            var e = Assert.Throws<DeviceException>(() => Driver.GetTicket(EPaperSource.TaCoSR, 0, 1, false));
            Assert.Equal(DeviceErrorCode.StackEmpty, e.Error);
            // One ticket put back in stacker 1 is taken on the next call, so the earlier failure
            // did not leave the chain skipping that stack.
            Device.LoadTickets(TP.Stacker1, 1);
            Driver.GetTicket(EPaperSource.TaCoSR, 0, 1, false);
            Assert.Equal(0, Device.TicketCount(TP.Stacker1));
            Assert.Equal(TP.RF, Device.CurrentTicket.Position);
        }

        [Fact]
        public void ATicketAlreadyInsideIsUsedAndASingleSourceFeedsTheCoder()
        {
            Driver.GetTicket(EPaperSource.Stack3, 0, 1, false);
            Assert.Equal(TP.Coder, Device.CurrentTicket.Position);
            Driver.GetTicket(EPaperSource.Stack2, 0, 1, false);
            Assert.Equal(9, Device.TicketCount(TP.Stacker2));
            Assert.Equal(10, Device.TicketCount(TP.Stacker1));
        }

        [Theory]
        [InlineData(true, 5, 3, Co460.CodingOptions.None)]
        [InlineData(true, 5, 4, Co460.CodingOptions.ForceEject)]
        [InlineData(true, 1, 0, Co460.CodingOptions.ForceCutting)]
        [InlineData(false, 5, 3, Co460.CodingOptions.ForceCutting)]
        public void OptimizedFanfoldBatchesCutOnlyAtTheBatchEnd(bool batchCut, int quantity, int order, Co460.CodingOptions expected)
        {
            // The second argument is the batch-cut flag. With 5 tickets, order 3 gets no option
            // and order 4, the last of 0..4, gets ForceEject. A batch of 1 gets ForceCutting at
            // order 0. Without batch cut, order 3 of 5 already gets ForceCutting.
            var mgr = new PaperSourceMgr(Driver, batchCut);
            mgr.GetTicket(EPaperSource.LeporelloB1, order, quantity, true);
            Assert.Equal(expected, mgr.CodingOptions);
            Assert.Equal(TP.Leporello2, mgr.SourcePosition);
            // The manager sets the options and Leporello2 as source, but no ticket is drawn in.
            Assert.Null(Device.CurrentTicket);
        }

        [Fact]
        public void NonOptimizedFanfoldFeedsWithoutCutting()
        {
            // The last argument false takes the non-optimized path, which feeds an uncut ticket to
            // the coder.
            Driver.GetTicket(EPaperSource.LeporelloAB, 0, 2, false);
            Assert.False(Device.CurrentTicket.Cut);
            Assert.Equal(TP.Coder, Device.CurrentTicket.Position);
        }

        [Fact]
        public void SourcesAndTraysFollowThePresenceBitsAndThePrinterType()
        {
            Device.Utilisation = Co460.UtilisationBits.AutomaticPickup | Co460.UtilisationBits.AP;
            // RescanUtilisation runs before Open so the dialog lists only the sources these two
            // bits allow. The stack 3 recycling and high-speed eject boxes stay visible, as they
            // follow the printer type.
            Driver.RescanUtilisation();
            Open();
            Assert.Equal(new[] { "Print unit (front)", "Stack 1" }, Form.cmbSource.Items.Cast<object>().Select(i => i.ToString()));
            Assert.True(Form.chkRecycleStack3.Visible && Form.chkHiSpeedEject.Visible);
        }

        [Fact]
        public void TheSourceDecidesWhichTestsAreOffered()
        {
            OpenTests("Retraction (top)");
            Assert.False(Form.cmdPrintTest.Enabled);
            Assert.False(Form.cmdErase.Enabled);
            Assert.True(Form.cmdRead.Enabled);
            Assert.False(Form.cmdReadAll.Enabled);
            // Setting SelectedIndex raises the selection change at once, so Read and simultaneous
            // printing are already off without pumping messages.
            Form.cmbSource.SelectedIndex = 2;   // Fanfold 1
            Assert.False(Form.cmdRead.Enabled);
            Assert.False(Form.chkMetamorphosis.Enabled);
        }

        [Fact]
        public void SimultaneousPrintingUsesTheFastStrobeRangeAndKeepsAFittingValue()
        {
            OpenTests();
            Assert.Equal(CoderUnlimited.PrintStrobe.DefaultValue, (int)Form.updPrintStrobe.Value);
            // Checking metamorphosis raises the strobe maximum to FastPrintStrobe.MaxValue; the
            // default value fits that range and is kept, and the fast erase strobe becomes
            // editable.
            Form.chkMetamorphosis.Checked = true;
            Assert.Equal(CoderUnlimited.FastPrintStrobe.MaxValue, (int)Form.updPrintStrobe.Maximum);
            Assert.Equal(CoderUnlimited.PrintStrobe.DefaultValue, (int)Form.updPrintStrobe.Value);
            Assert.True(Form.updFastEraseStrobe.Enabled);
        }
    }

    public class OneTrayTests : DriverFixture
    {
        /// <summary>
        /// GCoderCUBE is passed to the fixture in place of GCoderUnlimited3S.
        /// </summary>
        public OneTrayTests() : base(GDevice.GDeclaration.EPrinterType.GCoderCUBE) { }

        [Fact]
        public void APrinterWithoutTraysHidesTheStackRecyclingAndTheHighSpeedEject()
        {
            Open();
            Assert.False(Form.chkRecycleStack1.Visible || Form.chkRecycleStack2.Visible || Form.chkHiSpeedEject.Visible);
        }
    }
}

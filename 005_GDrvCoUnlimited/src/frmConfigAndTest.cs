/*
 * A Windows Forms dialog that edits the coder driver's stored parameters and runs hands-on tests
 * against the device. On Load it reads a GParam from the driver's config into the checkboxes. It
 * also fills the ticket-source and test-pattern lists from the features the device reports, and
 * seeds the strobe and pressure spinners from the coder setting ranges. Most test buttons follow
 * the same sequence: show a wait cursor, call CheckStatus to connect and refresh which controls
 * are enabled, move a ticket from the selected source with GetTicket, act on it, then eject it or
 * send it back. Results and errors are appended to the read-only log box through Display and
 * HandleException, and OK writes the checkbox values back to the driver's config.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using GBasic;
using GData;
using GDevice;
using GKDLibCS;
using GSDKeyD;
using GUI;
using TorvoZo.Oss.Devices;
using TransportPosition = TorvoZo.Oss.Devices.Co460.TransportPosition;
using TransportOptions = TorvoZo.Oss.Devices.Co460.TransportOptions;
using CodingOptions = TorvoZo.Oss.Devices.Co460.CodingOptions;
using CodingErrorOption = TorvoZo.Oss.Devices.Co460.CodingErrorOption;
using SensorFlags = TorvoZo.Oss.Devices.Co460.SensorFlags;
using CleanOutOptions = TorvoZo.Oss.Devices.Co460.CleanOutOptions;
using UtilisationBits = TorvoZo.Oss.Devices.Co460.UtilisationBits;
using ReadFlags = TorvoZo.Oss.Devices.Bll4.ReadFlags;
using EPrinterType = GDevice.GDeclaration.EPrinterType;
using ERequestStatus = GDevice.GDeclaration.ERequestStatus;
using CoderUnlimited = GDevice.CoderFamily.CoderUnlimited;

namespace GDrvCoUnlimited
{
    /// <summary>
    /// Use the two-argument constructor when showing this form; Load and LoadMessages dereference
    /// _printerDriver, which the parameterless constructor leaves null.
    /// </summary>
    public class frmConfigAndTest : Form
    {
        #region ------------- variables

        /// <summary>
        /// Set only by the two-argument constructor; every device action and the config read and
        /// write go through it.
        /// </summary>
        GGDrvCoUnlimited _printerDriver;
        /// <summary>
        /// Number of stack trays, taken from the printer type code. Load uses it only to decide
        /// which recycle-stack checkboxes stay visible.
        /// </summary>
        int _nbTrays;

        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.TabControl SSTab1;
        public System.Windows.Forms.TabPage _SSTab1_TabPage0;
        public System.Windows.Forms.GroupBox fraAutoRecycle;
        public System.Windows.Forms.CheckBox chkRecycleFront;
        public System.Windows.Forms.CheckBox chkRecycleUp;
        public System.Windows.Forms.CheckBox chkRecycleStack1;
        public System.Windows.Forms.CheckBox chkRecycleStack2;
        public System.Windows.Forms.CheckBox chkRecycleStack3;
        public System.Windows.Forms.Button cmdSaveAs;
        public System.Windows.Forms.Button cmdLoadFrom;
        public System.Windows.Forms.Button cmdDefault;
        public System.Windows.Forms.CheckBox chkDeleteExpiredLevels;
        public System.Windows.Forms.TabPage _SSTab1_TabPage1;
        public System.Windows.Forms.Button cmdClear;
        public System.Windows.Forms.GroupBox fraTest;
        internal System.Windows.Forms.Button cmdReadAll;
        public System.Windows.Forms.Button cmdRead;
        public System.Windows.Forms.Button cmdPrintTest;
        public System.Windows.Forms.Button cmdEject;
        public System.Windows.Forms.ComboBox cmbSource;
        public System.Windows.Forms.ComboBox cmbPrintTest;
        public System.Windows.Forms.Button cmdErase;
        public System.Windows.Forms.Label lblSource;
        internal System.Windows.Forms.TextBox txtDisplay;
        public System.Windows.Forms.Button cmdCancel;
        public System.Windows.Forms.Button cmdOK;
        public System.Windows.Forms.Button cmdVersions;
        public System.Windows.Forms.Button cmdLoadFirmware;
        public System.Windows.Forms.CheckBox chkReadInfraredBarCode;
        public System.Windows.Forms.Button cmdReadBarCode;
        public System.Windows.Forms.Button cmdScanHardware;
        internal System.Windows.Forms.NumericUpDown updPressure;
        internal System.Windows.Forms.NumericUpDown updFastEraseStrobe;
        internal System.Windows.Forms.NumericUpDown updEraseStrobe;
        internal System.Windows.Forms.NumericUpDown updPrintStrobe;
        internal System.Windows.Forms.Label lblPressure;
        internal System.Windows.Forms.Label lblFastEraseStrobe;
        internal System.Windows.Forms.Label lblEraseStrobe;
        internal System.Windows.Forms.Label lblPrintStrobe;
        internal System.Windows.Forms.CheckBox chkMetamorphosis;
        internal System.Windows.Forms.NumericUpDown updEraseLength;
        internal System.Windows.Forms.Label lblEraseLength;
        public System.Windows.Forms.Button cmdCleanHead;
        public System.Windows.Forms.Button cmdSaveLogAs;
        public System.Windows.Forms.CheckBox chkHiSpeedEject;

        #endregion

        #region ------------- initialisation

        /// <summary>
        /// Pairs a transport position with its translated label, so the combo box shows text while
        /// the handlers read Source back.
        /// </summary>
        private class TicketSource
        {
            private TorvoZo.Oss.Devices.Co460.TransportPosition _source;
            private string _label;

            public TicketSource(TorvoZo.Oss.Devices.Co460.TransportPosition source)
            {
                this._source = source;
                this._label = GetMessage(source);
            }

            public TorvoZo.Oss.Devices.Co460.TransportPosition Source => this._source;

            /// <summary>
            /// True for every position except recycle retraction and the two motorized leporello
            /// positions. UpdateTestPrintFrame uses it to enable Erase and the erase-related
            /// spinners.
            /// </summary>
            public bool IsThermoRewrite
            {
                get
                {
                    switch (this._source)
                    {
                        case TorvoZo.Oss.Devices.Co460.TransportPosition.RecycleRetraction:
                        case TorvoZo.Oss.Devices.Co460.TransportPosition.MotorizedLeporello:
                        case TorvoZo.Oss.Devices.Co460.TransportPosition.MotorizedLeporello2:
                            return false;
                        default:
                            return true;
                    }
                }
            }

            /// <summary>
            /// GetTicket uses this to pick TransportOptions.Play for the two leporello sources.
            /// </summary>
            public bool IsLeporello
            {
                get
                {
                    switch (this._source)
                    {
                        case TorvoZo.Oss.Devices.Co460.TransportPosition.MotorizedLeporello:
                        case TorvoZo.Oss.Devices.Co460.TransportPosition.MotorizedLeporello2:
                            return true;
                        default:
                            return false;
                    }
                }
            }

            public override string ToString() => this._label;

            /// <summary>
            /// The position's numeric value is the key in the transport-position message set.
            /// </summary>
            public static string GetMessage(TorvoZo.Oss.Devices.Co460.TransportPosition source)
            {
                return GGlobal.MMessage.FindMessage((int) MessageSet.gco_TransportPosition, (int) source);
            }
        }

        /// <summary>
        /// The MsgEnum value is the message key, so renumbering an enum member changes which
        /// translated text appears.
        /// </summary>
        private string FindMsg(MsgEnum msg) => GGlobal.MMessage.FindMessage((int)MessageSet.gdrvco_qComConfigMessages, (int)msg);

        /// <summary>
        /// Replaces the designer's placeholder texts. The title joins the printer type label and
        /// the translated title. The recycle checkboxes take the transport-position labels rather
        /// than dialog messages.
        /// </summary>
        void LoadMessages()
        {
            cmdOK.Text = GGlobal.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.OK);
            cmdCancel.Text = GGlobal.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.Cancel);
            cmdClear.Text = GGlobal.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.CmdClear);
            Text = _printerDriver.Printer.PrinterType.Label + " - " + FindMsg(MsgEnum.Title);
            cmdVersions.Text = FindMsg(MsgEnum.DisplayFirmwareVersion);
            cmdDefault.Text = FindMsg(MsgEnum.LoadDefaultValues);
            chkMetamorphosis.Text = FindMsg(MsgEnum.Metamorphosis);
            lblPrintStrobe.Text = FindMsg(MsgEnum.StrobePrint);
            lblEraseStrobe.Text = FindMsg(MsgEnum.StrobeErase);
            lblFastEraseStrobe.Text = FindMsg(MsgEnum.StrobeFastErase);
            lblEraseLength.Text = FindMsg(MsgEnum.EraseLength);
            lblPressure.Text = FindMsg(MsgEnum.lblPressure);
            cmdLoadFirmware.Text = FindMsg(MsgEnum.cmdLoadFirmware);
            fraTest.Text = FindMsg(MsgEnum.fraPrintTest);
            lblSource.Text = FindMsg(MsgEnum.lblSource);
            cmdPrintTest.Text = FindMsg(MsgEnum.cmdPrint);
            cmdErase.Text = FindMsg(MsgEnum.cmdErase);
            cmdEject.Text = FindMsg(MsgEnum.cmdEject);
            cmdRead.Text = FindMsg(MsgEnum.cmdRead);
            cmdReadAll.Text = FindMsg(MsgEnum.cmdReadAll);
            cmdScanHardware.Text = FindMsg(MsgEnum.cmdScanHardware);
            cmdReadBarCode.Text = FindMsg(MsgEnum.cmdReadBarcode);
            cmdCleanHead.Text = FindMsg(MsgEnum.cmdCleanHead);
            fraAutoRecycle.Text = FindMsg(MsgEnum.fraAutoRecycle);
            chkDeleteExpiredLevels.Text = FindMsg(MsgEnum.chkDeleteExpiredLevels);
            chkReadInfraredBarCode.Text = FindMsg(MsgEnum.chkReadInfraredBarCode);
            chkHiSpeedEject.Text = FindMsg(MsgEnum.chkHiSpeedEject);
            _SSTab1_TabPage0.Text = FindMsg(MsgEnum.tabParameters);
            _SSTab1_TabPage1.Text = FindMsg(MsgEnum.tabTests);
            cmdLoadFrom.Text = FindMsg(MsgEnum.cmdLoadFrom);
            cmdSaveAs.Text = FindMsg(MsgEnum.cmdSaveAs);
            chkRecycleUp.Text = TicketSource.GetMessage(TorvoZo.Oss.Devices.Co460.TransportPosition.RecycleRetraction);
            chkRecycleFront.Text = TicketSource.GetMessage(TorvoZo.Oss.Devices.Co460.TransportPosition.PrintUnit);
            chkRecycleStack1.Text = TicketSource.GetMessage(TorvoZo.Oss.Devices.Co460.TransportPosition.Stack1);
            chkRecycleStack2.Text = TicketSource.GetMessage(TorvoZo.Oss.Devices.Co460.TransportPosition.Stack2);
            chkRecycleStack3.Text = TicketSource.GetMessage(TorvoZo.Oss.Devices.Co460.TransportPosition.Stack3);
            // Reuses the cmdSaveAs message, so both save buttons show the same caption.
            cmdSaveLogAs.Text = FindMsg(MsgEnum.cmdSaveAs);

        }

        public frmConfigAndTest()
            : base()
        {
            //This call is required by the Windows Form Designer.
            InitializeComponent();
        }

        /// <summary>
        /// When allowConfig is false, the parameters tab is removed and OK is disabled, so nothing
        /// can be saved while the tests stay usable.
        /// </summary>
        public frmConfigAndTest(GGDrvCoUnlimited printerDriver, bool allowConfig)
            : this()
        {

            _printerDriver = printerDriver;

            // For example, GCoderUnlimited3S gives 3 trays and keeps all three stack checkboxes;
            // 1S keeps only Stack1; any other type gives 0 and hides all three.
            switch (_printerDriver.Printer.PrinterTypeCode)
            {
                case EPrinterType.GCoderUnlimited1S:
                    _nbTrays = 1;
                    break;
                case EPrinterType.GCoderUnlimited3S:
                    _nbTrays = 3;
                    break;
                default:
                    _nbTrays = 0;
                    break;
            }

            if (!allowConfig)
            {
                // After removal the tests tab is the only page, so SelectedIndex 0 in Load and the
                // Shown handler both land on it.
                SSTab1.TabPages.Remove(_SSTab1_TabPage0);
                cmdOK.Enabled = false;
            }
        }

        /// <summary>
        /// Releases the designer's component container before the base form disposes itself.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Besides layout, this wires every event handler below. It caps updEraseLength at 86 and
        /// sets a step of 5 on the three strobe spinners. InitStrobeSettings later sets the ranges
        /// of the strobe and pressure spinners.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmConfigAndTest));
            this.SSTab1 = new System.Windows.Forms.TabControl();
            this._SSTab1_TabPage0 = new System.Windows.Forms.TabPage();
            this.chkHiSpeedEject = new System.Windows.Forms.CheckBox();
            this.chkReadInfraredBarCode = new System.Windows.Forms.CheckBox();
            this.fraAutoRecycle = new System.Windows.Forms.GroupBox();
            this.chkRecycleFront = new System.Windows.Forms.CheckBox();
            this.chkRecycleUp = new System.Windows.Forms.CheckBox();
            this.chkRecycleStack1 = new System.Windows.Forms.CheckBox();
            this.chkRecycleStack2 = new System.Windows.Forms.CheckBox();
            this.chkRecycleStack3 = new System.Windows.Forms.CheckBox();
            this.cmdSaveAs = new System.Windows.Forms.Button();
            this.cmdLoadFrom = new System.Windows.Forms.Button();
            this.cmdDefault = new System.Windows.Forms.Button();
            this.chkDeleteExpiredLevels = new System.Windows.Forms.CheckBox();
            this._SSTab1_TabPage1 = new System.Windows.Forms.TabPage();
            this.cmdSaveLogAs = new System.Windows.Forms.Button();
            this.cmdCleanHead = new System.Windows.Forms.Button();
            this.cmdScanHardware = new System.Windows.Forms.Button();
            this.cmdVersions = new System.Windows.Forms.Button();
            this.cmdLoadFirmware = new System.Windows.Forms.Button();
            this.cmdClear = new System.Windows.Forms.Button();
            this.fraTest = new System.Windows.Forms.GroupBox();
            this.updEraseLength = new System.Windows.Forms.NumericUpDown();
            this.lblEraseLength = new System.Windows.Forms.Label();
            this.updPressure = new System.Windows.Forms.NumericUpDown();
            this.updFastEraseStrobe = new System.Windows.Forms.NumericUpDown();
            this.updEraseStrobe = new System.Windows.Forms.NumericUpDown();
            this.updPrintStrobe = new System.Windows.Forms.NumericUpDown();
            this.lblPressure = new System.Windows.Forms.Label();
            this.lblFastEraseStrobe = new System.Windows.Forms.Label();
            this.lblEraseStrobe = new System.Windows.Forms.Label();
            this.lblPrintStrobe = new System.Windows.Forms.Label();
            this.chkMetamorphosis = new System.Windows.Forms.CheckBox();
            this.cmdReadBarCode = new System.Windows.Forms.Button();
            this.cmdReadAll = new System.Windows.Forms.Button();
            this.cmdRead = new System.Windows.Forms.Button();
            this.cmdPrintTest = new System.Windows.Forms.Button();
            this.cmdEject = new System.Windows.Forms.Button();
            this.cmbSource = new System.Windows.Forms.ComboBox();
            this.cmbPrintTest = new System.Windows.Forms.ComboBox();
            this.cmdErase = new System.Windows.Forms.Button();
            this.lblSource = new System.Windows.Forms.Label();
            this.txtDisplay = new System.Windows.Forms.TextBox();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.cmdOK = new System.Windows.Forms.Button();
            this.SSTab1.SuspendLayout();
            this._SSTab1_TabPage0.SuspendLayout();
            this.fraAutoRecycle.SuspendLayout();
            this._SSTab1_TabPage1.SuspendLayout();
            this.fraTest.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.updEraseLength)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.updPressure)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.updFastEraseStrobe)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.updEraseStrobe)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.updPrintStrobe)).BeginInit();
            this.SuspendLayout();
            // 
            // SSTab1
            // 
            this.SSTab1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.SSTab1.Controls.Add(this._SSTab1_TabPage0);
            this.SSTab1.Controls.Add(this._SSTab1_TabPage1);
            this.SSTab1.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.SSTab1.ItemSize = new System.Drawing.Size(42, 18);
            this.SSTab1.Location = new System.Drawing.Point(3, 12);
            this.SSTab1.Name = "SSTab1";
            this.SSTab1.SelectedIndex = 0;
            this.SSTab1.Size = new System.Drawing.Size(655, 529);
            this.SSTab1.TabIndex = 0;
            this.SSTab1.SelectedIndexChanged += new System.EventHandler(this.SSTab1_SelectedIndexChanged);
            // 
            // _SSTab1_TabPage0
            // 
            this._SSTab1_TabPage0.Controls.Add(this.chkHiSpeedEject);
            this._SSTab1_TabPage0.Controls.Add(this.chkReadInfraredBarCode);
            this._SSTab1_TabPage0.Controls.Add(this.fraAutoRecycle);
            this._SSTab1_TabPage0.Controls.Add(this.cmdSaveAs);
            this._SSTab1_TabPage0.Controls.Add(this.cmdLoadFrom);
            this._SSTab1_TabPage0.Controls.Add(this.cmdDefault);
            this._SSTab1_TabPage0.Controls.Add(this.chkDeleteExpiredLevels);
            this._SSTab1_TabPage0.Location = new System.Drawing.Point(4, 22);
            this._SSTab1_TabPage0.Name = "_SSTab1_TabPage0";
            this._SSTab1_TabPage0.Size = new System.Drawing.Size(647, 503);
            this._SSTab1_TabPage0.TabIndex = 0;
            this._SSTab1_TabPage0.Text = "Parameters";
            // 
            // chkHiSpeedEject
            // 
            this.chkHiSpeedEject.AutoSize = true;
            this.chkHiSpeedEject.BackColor = System.Drawing.SystemColors.Control;
            this.chkHiSpeedEject.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkHiSpeedEject.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkHiSpeedEject.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkHiSpeedEject.Location = new System.Drawing.Point(13, 56);
            this.chkHiSpeedEject.Name = "chkHiSpeedEject";
            this.chkHiSpeedEject.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkHiSpeedEject.Size = new System.Drawing.Size(97, 17);
            this.chkHiSpeedEject.TabIndex = 13;
            this.chkHiSpeedEject.Text = "Ejection rapide";
            this.chkHiSpeedEject.UseVisualStyleBackColor = false;
            // 
            // chkReadInfraredBarCode
            // 
            this.chkReadInfraredBarCode.AutoSize = true;
            this.chkReadInfraredBarCode.BackColor = System.Drawing.SystemColors.Control;
            this.chkReadInfraredBarCode.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkReadInfraredBarCode.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkReadInfraredBarCode.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkReadInfraredBarCode.Location = new System.Drawing.Point(13, 33);
            this.chkReadInfraredBarCode.Name = "chkReadInfraredBarCode";
            this.chkReadInfraredBarCode.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkReadInfraredBarCode.Size = new System.Drawing.Size(200, 17);
            this.chkReadInfraredBarCode.TabIndex = 1;
            this.chkReadInfraredBarCode.Text = "Lecture code barre dans l'infrarouge";
            this.chkReadInfraredBarCode.UseVisualStyleBackColor = false;
            // 
            // fraAutoRecycle
            // 
            this.fraAutoRecycle.BackColor = System.Drawing.SystemColors.Control;
            this.fraAutoRecycle.Controls.Add(this.chkRecycleFront);
            this.fraAutoRecycle.Controls.Add(this.chkRecycleUp);
            this.fraAutoRecycle.Controls.Add(this.chkRecycleStack1);
            this.fraAutoRecycle.Controls.Add(this.chkRecycleStack2);
            this.fraAutoRecycle.Controls.Add(this.chkRecycleStack3);
            this.fraAutoRecycle.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.fraAutoRecycle.ForeColor = System.Drawing.SystemColors.ControlText;
            this.fraAutoRecycle.Location = new System.Drawing.Point(13, 96);
            this.fraAutoRecycle.Name = "fraAutoRecycle";
            this.fraAutoRecycle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.fraAutoRecycle.Size = new System.Drawing.Size(145, 134);
            this.fraAutoRecycle.TabIndex = 3;
            this.fraAutoRecycle.TabStop = false;
            this.fraAutoRecycle.Text = "fraAutoRecycle";
            // 
            // chkRecycleFront
            // 
            this.chkRecycleFront.BackColor = System.Drawing.SystemColors.Control;
            this.chkRecycleFront.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkRecycleFront.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkRecycleFront.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkRecycleFront.Location = new System.Drawing.Point(8, 43);
            this.chkRecycleFront.Name = "chkRecycleFront";
            this.chkRecycleFront.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkRecycleFront.Size = new System.Drawing.Size(129, 17);
            this.chkRecycleFront.TabIndex = 1;
            this.chkRecycleFront.Text = "chkRecycleFront";
            this.chkRecycleFront.UseVisualStyleBackColor = false;
            // 
            // chkRecycleUp
            // 
            this.chkRecycleUp.BackColor = System.Drawing.SystemColors.Control;
            this.chkRecycleUp.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkRecycleUp.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkRecycleUp.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkRecycleUp.Location = new System.Drawing.Point(8, 22);
            this.chkRecycleUp.Name = "chkRecycleUp";
            this.chkRecycleUp.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkRecycleUp.Size = new System.Drawing.Size(129, 17);
            this.chkRecycleUp.TabIndex = 0;
            this.chkRecycleUp.Text = "chkRecycleUp";
            this.chkRecycleUp.UseVisualStyleBackColor = false;
            // 
            // chkRecycleStack1
            // 
            this.chkRecycleStack1.BackColor = System.Drawing.SystemColors.Control;
            this.chkRecycleStack1.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkRecycleStack1.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkRecycleStack1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkRecycleStack1.Location = new System.Drawing.Point(8, 64);
            this.chkRecycleStack1.Name = "chkRecycleStack1";
            this.chkRecycleStack1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkRecycleStack1.Size = new System.Drawing.Size(129, 17);
            this.chkRecycleStack1.TabIndex = 2;
            this.chkRecycleStack1.Text = "chkRecycleStack1";
            this.chkRecycleStack1.UseVisualStyleBackColor = false;
            // 
            // chkRecycleStack2
            // 
            this.chkRecycleStack2.BackColor = System.Drawing.SystemColors.Control;
            this.chkRecycleStack2.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkRecycleStack2.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkRecycleStack2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkRecycleStack2.Location = new System.Drawing.Point(8, 85);
            this.chkRecycleStack2.Name = "chkRecycleStack2";
            this.chkRecycleStack2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkRecycleStack2.Size = new System.Drawing.Size(129, 17);
            this.chkRecycleStack2.TabIndex = 3;
            this.chkRecycleStack2.Text = "chkRecycleStack2";
            this.chkRecycleStack2.UseVisualStyleBackColor = false;
            // 
            // chkRecycleStack3
            // 
            this.chkRecycleStack3.BackColor = System.Drawing.SystemColors.Control;
            this.chkRecycleStack3.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkRecycleStack3.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkRecycleStack3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkRecycleStack3.Location = new System.Drawing.Point(8, 108);
            this.chkRecycleStack3.Name = "chkRecycleStack3";
            this.chkRecycleStack3.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkRecycleStack3.Size = new System.Drawing.Size(129, 17);
            this.chkRecycleStack3.TabIndex = 4;
            this.chkRecycleStack3.Text = "chkRecycleStack3";
            this.chkRecycleStack3.UseVisualStyleBackColor = false;
            // 
            // cmdSaveAs
            // 
            this.cmdSaveAs.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdSaveAs.BackColor = System.Drawing.SystemColors.Control;
            this.cmdSaveAs.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdSaveAs.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdSaveAs.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdSaveAs.Location = new System.Drawing.Point(444, 17);
            this.cmdSaveAs.Name = "cmdSaveAs";
            this.cmdSaveAs.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdSaveAs.Size = new System.Drawing.Size(177, 33);
            this.cmdSaveAs.TabIndex = 10;
            this.cmdSaveAs.Text = "cmdSaveAs";
            this.cmdSaveAs.UseVisualStyleBackColor = true;
            this.cmdSaveAs.Click += new System.EventHandler(this.cmdSaveAs_Click);
            // 
            // cmdLoadFrom
            // 
            this.cmdLoadFrom.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdLoadFrom.BackColor = System.Drawing.SystemColors.Control;
            this.cmdLoadFrom.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdLoadFrom.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdLoadFrom.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdLoadFrom.Location = new System.Drawing.Point(444, 57);
            this.cmdLoadFrom.Name = "cmdLoadFrom";
            this.cmdLoadFrom.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdLoadFrom.Size = new System.Drawing.Size(177, 33);
            this.cmdLoadFrom.TabIndex = 11;
            this.cmdLoadFrom.Text = "cmdLoadFrom";
            this.cmdLoadFrom.UseVisualStyleBackColor = true;
            this.cmdLoadFrom.Click += new System.EventHandler(this.cmdLoadFrom_Click);
            // 
            // cmdDefault
            // 
            this.cmdDefault.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdDefault.BackColor = System.Drawing.SystemColors.Control;
            this.cmdDefault.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdDefault.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdDefault.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdDefault.Location = new System.Drawing.Point(444, 96);
            this.cmdDefault.Name = "cmdDefault";
            this.cmdDefault.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdDefault.Size = new System.Drawing.Size(177, 33);
            this.cmdDefault.TabIndex = 12;
            this.cmdDefault.Text = "cmdDefault";
            this.cmdDefault.UseVisualStyleBackColor = true;
            this.cmdDefault.Click += new System.EventHandler(this.cmdDefault_Click);
            // 
            // chkDeleteExpiredLevels
            // 
            this.chkDeleteExpiredLevels.AutoSize = true;
            this.chkDeleteExpiredLevels.BackColor = System.Drawing.SystemColors.Control;
            this.chkDeleteExpiredLevels.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkDeleteExpiredLevels.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkDeleteExpiredLevels.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkDeleteExpiredLevels.Location = new System.Drawing.Point(13, 10);
            this.chkDeleteExpiredLevels.Name = "chkDeleteExpiredLevels";
            this.chkDeleteExpiredLevels.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkDeleteExpiredLevels.Size = new System.Drawing.Size(139, 17);
            this.chkDeleteExpiredLevels.TabIndex = 0;
            this.chkDeleteExpiredLevels.Text = "chkDeleteExpiredLevels";
            this.chkDeleteExpiredLevels.UseVisualStyleBackColor = false;
            // 
            // _SSTab1_TabPage1
            // 
            this._SSTab1_TabPage1.Controls.Add(this.cmdSaveLogAs);
            this._SSTab1_TabPage1.Controls.Add(this.cmdCleanHead);
            this._SSTab1_TabPage1.Controls.Add(this.cmdScanHardware);
            this._SSTab1_TabPage1.Controls.Add(this.cmdVersions);
            this._SSTab1_TabPage1.Controls.Add(this.cmdLoadFirmware);
            this._SSTab1_TabPage1.Controls.Add(this.cmdClear);
            this._SSTab1_TabPage1.Controls.Add(this.fraTest);
            this._SSTab1_TabPage1.Controls.Add(this.txtDisplay);
            this._SSTab1_TabPage1.Location = new System.Drawing.Point(4, 22);
            this._SSTab1_TabPage1.Name = "_SSTab1_TabPage1";
            this._SSTab1_TabPage1.Size = new System.Drawing.Size(647, 503);
            this._SSTab1_TabPage1.TabIndex = 1;
            this._SSTab1_TabPage1.Text = "Tests-Clean";
            // 
            // cmdSaveLogAs
            // 
            this.cmdSaveLogAs.BackColor = System.Drawing.SystemColors.Control;
            this.cmdSaveLogAs.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdSaveLogAs.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdSaveLogAs.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdSaveLogAs.Location = new System.Drawing.Point(13, 306);
            this.cmdSaveLogAs.Name = "cmdSaveLogAs";
            this.cmdSaveLogAs.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdSaveLogAs.Size = new System.Drawing.Size(128, 27);
            this.cmdSaveLogAs.TabIndex = 9;
            this.cmdSaveLogAs.Text = "cmdSaveLogAs";
            this.cmdSaveLogAs.UseVisualStyleBackColor = true;
            this.cmdSaveLogAs.Click += new System.EventHandler(this.cmdSaveLogAs_Click);
            // 
            // cmdCleanHead
            // 
            this.cmdCleanHead.BackColor = System.Drawing.SystemColors.Control;
            this.cmdCleanHead.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdCleanHead.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdCleanHead.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdCleanHead.Location = new System.Drawing.Point(9, 111);
            this.cmdCleanHead.Name = "cmdCleanHead";
            this.cmdCleanHead.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdCleanHead.Size = new System.Drawing.Size(203, 27);
            this.cmdCleanHead.TabIndex = 8;
            this.cmdCleanHead.Text = "&Clean head";
            this.cmdCleanHead.UseVisualStyleBackColor = true;
            this.cmdCleanHead.Click += new System.EventHandler(this.cmdCleanHead_Click);
            // 
            // cmdScanHardware
            // 
            this.cmdScanHardware.BackColor = System.Drawing.SystemColors.Control;
            this.cmdScanHardware.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdScanHardware.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdScanHardware.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdScanHardware.Location = new System.Drawing.Point(9, 45);
            this.cmdScanHardware.Name = "cmdScanHardware";
            this.cmdScanHardware.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdScanHardware.Size = new System.Drawing.Size(203, 27);
            this.cmdScanHardware.TabIndex = 7;
            this.cmdScanHardware.Text = "Scan Hardware";
            this.cmdScanHardware.UseVisualStyleBackColor = true;
            this.cmdScanHardware.Click += new System.EventHandler(this.cmdScanHardware_Click);
            // 
            // cmdVersions
            // 
            this.cmdVersions.BackColor = System.Drawing.SystemColors.Control;
            this.cmdVersions.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdVersions.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdVersions.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdVersions.Location = new System.Drawing.Point(9, 12);
            this.cmdVersions.Name = "cmdVersions";
            this.cmdVersions.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdVersions.Size = new System.Drawing.Size(203, 27);
            this.cmdVersions.TabIndex = 0;
            this.cmdVersions.Text = "cmdVersions";
            this.cmdVersions.UseVisualStyleBackColor = true;
            this.cmdVersions.Click += new System.EventHandler(this.cmdVersions_Click);
            // 
            // cmdLoadFirmware
            // 
            this.cmdLoadFirmware.BackColor = System.Drawing.SystemColors.Control;
            this.cmdLoadFirmware.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdLoadFirmware.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdLoadFirmware.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdLoadFirmware.Location = new System.Drawing.Point(9, 78);
            this.cmdLoadFirmware.Name = "cmdLoadFirmware";
            this.cmdLoadFirmware.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdLoadFirmware.Size = new System.Drawing.Size(203, 27);
            this.cmdLoadFirmware.TabIndex = 1;
            this.cmdLoadFirmware.Text = "cmdLoadFirmware";
            this.cmdLoadFirmware.UseVisualStyleBackColor = true;
            this.cmdLoadFirmware.Click += new System.EventHandler(this.cmdLoadFirmware_Click);
            // 
            // cmdClear
            // 
            this.cmdClear.BackColor = System.Drawing.SystemColors.Control;
            this.cmdClear.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdClear.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdClear.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdClear.Location = new System.Drawing.Point(13, 273);
            this.cmdClear.Name = "cmdClear";
            this.cmdClear.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdClear.Size = new System.Drawing.Size(128, 27);
            this.cmdClear.TabIndex = 6;
            this.cmdClear.Text = "cmdClear";
            this.cmdClear.UseVisualStyleBackColor = true;
            this.cmdClear.Click += new System.EventHandler(this.cmdClear_Click);
            // 
            // fraTest
            // 
            this.fraTest.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.fraTest.BackColor = System.Drawing.SystemColors.Control;
            this.fraTest.Controls.Add(this.updEraseLength);
            this.fraTest.Controls.Add(this.lblEraseLength);
            this.fraTest.Controls.Add(this.updPressure);
            this.fraTest.Controls.Add(this.updFastEraseStrobe);
            this.fraTest.Controls.Add(this.updEraseStrobe);
            this.fraTest.Controls.Add(this.updPrintStrobe);
            this.fraTest.Controls.Add(this.lblPressure);
            this.fraTest.Controls.Add(this.lblFastEraseStrobe);
            this.fraTest.Controls.Add(this.lblEraseStrobe);
            this.fraTest.Controls.Add(this.lblPrintStrobe);
            this.fraTest.Controls.Add(this.chkMetamorphosis);
            this.fraTest.Controls.Add(this.cmdReadBarCode);
            this.fraTest.Controls.Add(this.cmdReadAll);
            this.fraTest.Controls.Add(this.cmdRead);
            this.fraTest.Controls.Add(this.cmdPrintTest);
            this.fraTest.Controls.Add(this.cmdEject);
            this.fraTest.Controls.Add(this.cmbSource);
            this.fraTest.Controls.Add(this.cmbPrintTest);
            this.fraTest.Controls.Add(this.cmdErase);
            this.fraTest.Controls.Add(this.lblSource);
            this.fraTest.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.fraTest.ForeColor = System.Drawing.SystemColors.ControlText;
            this.fraTest.Location = new System.Drawing.Point(231, 3);
            this.fraTest.Name = "fraTest";
            this.fraTest.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.fraTest.Size = new System.Drawing.Size(413, 330);
            this.fraTest.TabIndex = 4;
            this.fraTest.TabStop = false;
            this.fraTest.Text = "fraPrint";
            // 
            // updEraseLength
            // 
            this.updEraseLength.Location = new System.Drawing.Point(173, 298);
            this.updEraseLength.Maximum = new decimal(new int[] { 86, 0, 0, 0 });
            this.updEraseLength.Name = "updEraseLength";
            this.updEraseLength.Size = new System.Drawing.Size(58, 21);
            this.updEraseLength.TabIndex = 20;
            // 
            // lblEraseLength
            // 
            this.lblEraseLength.AutoSize = true;
            this.lblEraseLength.Location = new System.Drawing.Point(6, 300);
            this.lblEraseLength.Name = "lblEraseLength";
            this.lblEraseLength.Size = new System.Drawing.Size(101, 13);
            this.lblEraseLength.TabIndex = 19;
            this.lblEraseLength.Text = "Erase Length (mm):";
            // 
            // updPressure
            // 
            this.updPressure.Location = new System.Drawing.Point(173, 271);
            this.updPressure.Name = "updPressure";
            this.updPressure.Size = new System.Drawing.Size(58, 21);
            this.updPressure.TabIndex = 18;
            // 
            // updFastEraseStrobe
            // 
            this.updFastEraseStrobe.Increment = new decimal(new int[] { 5, 0, 0, 0 });
            this.updFastEraseStrobe.Location = new System.Drawing.Point(173, 242);
            this.updFastEraseStrobe.Name = "updFastEraseStrobe";
            this.updFastEraseStrobe.Size = new System.Drawing.Size(58, 21);
            this.updFastEraseStrobe.TabIndex = 16;
            // 
            // updEraseStrobe
            // 
            this.updEraseStrobe.Increment = new decimal(new int[] { 5, 0, 0, 0 });
            this.updEraseStrobe.Location = new System.Drawing.Point(173, 213);
            this.updEraseStrobe.Name = "updEraseStrobe";
            this.updEraseStrobe.Size = new System.Drawing.Size(58, 21);
            this.updEraseStrobe.TabIndex = 14;
            // 
            // updPrintStrobe
            // 
            this.updPrintStrobe.Increment = new decimal(new int[] { 5, 0, 0, 0 });
            this.updPrintStrobe.Location = new System.Drawing.Point(173, 184);
            this.updPrintStrobe.Name = "updPrintStrobe";
            this.updPrintStrobe.Size = new System.Drawing.Size(58, 21);
            this.updPrintStrobe.TabIndex = 12;
            // 
            // lblPressure
            // 
            this.lblPressure.AutoSize = true;
            this.lblPressure.Location = new System.Drawing.Point(6, 273);
            this.lblPressure.Name = "lblPressure";
            this.lblPressure.Size = new System.Drawing.Size(53, 13);
            this.lblPressure.TabIndex = 17;
            this.lblPressure.Text = "Pressure:";
            // 
            // lblFastEraseStrobe
            // 
            this.lblFastEraseStrobe.AutoSize = true;
            this.lblFastEraseStrobe.Location = new System.Drawing.Point(6, 244);
            this.lblFastEraseStrobe.Name = "lblFastEraseStrobe";
            this.lblFastEraseStrobe.Size = new System.Drawing.Size(97, 13);
            this.lblFastEraseStrobe.TabIndex = 15;
            this.lblFastEraseStrobe.Text = "Fast Erase Strobe:";
            // 
            // lblEraseStrobe
            // 
            this.lblEraseStrobe.AutoSize = true;
            this.lblEraseStrobe.Location = new System.Drawing.Point(6, 215);
            this.lblEraseStrobe.Name = "lblEraseStrobe";
            this.lblEraseStrobe.Size = new System.Drawing.Size(73, 13);
            this.lblEraseStrobe.TabIndex = 13;
            this.lblEraseStrobe.Text = "Erase Strobe:";
            // 
            // lblPrintStrobe
            // 
            this.lblPrintStrobe.AutoSize = true;
            this.lblPrintStrobe.Location = new System.Drawing.Point(6, 186);
            this.lblPrintStrobe.Name = "lblPrintStrobe";
            this.lblPrintStrobe.Size = new System.Drawing.Size(68, 13);
            this.lblPrintStrobe.TabIndex = 11;
            this.lblPrintStrobe.Text = "Print Strobe:";
            // 
            // chkMetamorphosis
            // 
            this.chkMetamorphosis.AutoSize = true;
            this.chkMetamorphosis.Location = new System.Drawing.Point(9, 158);
            this.chkMetamorphosis.Name = "chkMetamorphosis";
            this.chkMetamorphosis.Size = new System.Drawing.Size(177, 17);
            this.chkMetamorphosis.TabIndex = 10;
            this.chkMetamorphosis.Text = "Simultaneous Printing + Erasing";
            this.chkMetamorphosis.UseVisualStyleBackColor = true;
            this.chkMetamorphosis.CheckedChanged += new System.EventHandler(this.chkMetamorphosis_CheckedChanged);
            // 
            // cmdReadBarCode
            // 
            this.cmdReadBarCode.BackColor = System.Drawing.SystemColors.Control;
            this.cmdReadBarCode.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdReadBarCode.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdReadBarCode.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdReadBarCode.Location = new System.Drawing.Point(125, 86);
            this.cmdReadBarCode.Name = "cmdReadBarCode";
            this.cmdReadBarCode.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdReadBarCode.Size = new System.Drawing.Size(108, 27);
            this.cmdReadBarCode.TabIndex = 6;
            this.cmdReadBarCode.Text = "Lecture code barre";
            this.cmdReadBarCode.UseVisualStyleBackColor = true;
            this.cmdReadBarCode.Click += new System.EventHandler(this.cmdReadBarCode_Click);
            // 
            // cmdReadAll
            // 
            this.cmdReadAll.Location = new System.Drawing.Point(125, 49);
            this.cmdReadAll.Name = "cmdReadAll";
            this.cmdReadAll.Size = new System.Drawing.Size(108, 27);
            this.cmdReadAll.TabIndex = 3;
            this.cmdReadAll.Text = "cmdReadAll";
            this.cmdReadAll.UseVisualStyleBackColor = true;
            this.cmdReadAll.Click += new System.EventHandler(this.cmdReadAll_Click);
            // 
            // cmdRead
            // 
            this.cmdRead.BackColor = System.Drawing.SystemColors.Control;
            this.cmdRead.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdRead.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdRead.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdRead.Location = new System.Drawing.Point(6, 49);
            this.cmdRead.Name = "cmdRead";
            this.cmdRead.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdRead.Size = new System.Drawing.Size(108, 27);
            this.cmdRead.TabIndex = 2;
            this.cmdRead.Text = "cmdRead";
            this.cmdRead.UseVisualStyleBackColor = true;
            this.cmdRead.Click += new System.EventHandler(this.cmdRead_Click);
            // 
            // cmdPrintTest
            // 
            this.cmdPrintTest.BackColor = System.Drawing.SystemColors.Control;
            this.cmdPrintTest.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdPrintTest.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdPrintTest.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdPrintTest.Location = new System.Drawing.Point(6, 119);
            this.cmdPrintTest.Name = "cmdPrintTest";
            this.cmdPrintTest.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdPrintTest.Size = new System.Drawing.Size(108, 27);
            this.cmdPrintTest.TabIndex = 7;
            this.cmdPrintTest.Text = "cmdPrintTest";
            this.cmdPrintTest.UseVisualStyleBackColor = true;
            this.cmdPrintTest.Click += new System.EventHandler(this.cmdPrintTest_Click);
            // 
            // cmdEject
            // 
            this.cmdEject.BackColor = System.Drawing.SystemColors.Control;
            this.cmdEject.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdEject.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdEject.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdEject.Location = new System.Drawing.Point(6, 86);
            this.cmdEject.Name = "cmdEject";
            this.cmdEject.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdEject.Size = new System.Drawing.Size(108, 27);
            this.cmdEject.TabIndex = 5;
            this.cmdEject.Text = "cmdEject";
            this.cmdEject.UseVisualStyleBackColor = true;
            this.cmdEject.Click += new System.EventHandler(this.cmdEject_Click);
            // 
            // cmbSource
            // 
            this.cmbSource.BackColor = System.Drawing.SystemColors.Window;
            this.cmbSource.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmbSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbSource.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmbSource.ForeColor = System.Drawing.SystemColors.WindowText;
            this.cmbSource.Location = new System.Drawing.Point(77, 16);
            this.cmbSource.Name = "cmbSource";
            this.cmbSource.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmbSource.Size = new System.Drawing.Size(334, 21);
            this.cmbSource.TabIndex = 1;
            this.cmbSource.SelectedIndexChanged += new System.EventHandler(this.cmbSource_SelectedIndexChanged);
            // 
            // cmbPrintTest
            // 
            this.cmbPrintTest.BackColor = System.Drawing.SystemColors.Window;
            this.cmbPrintTest.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmbPrintTest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbPrintTest.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmbPrintTest.ForeColor = System.Drawing.SystemColors.WindowText;
            this.cmbPrintTest.Location = new System.Drawing.Point(126, 125);
            this.cmbPrintTest.Name = "cmbPrintTest";
            this.cmbPrintTest.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmbPrintTest.Size = new System.Drawing.Size(286, 21);
            this.cmbPrintTest.TabIndex = 8;
            // 
            // cmdErase
            // 
            this.cmdErase.BackColor = System.Drawing.SystemColors.Control;
            this.cmdErase.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdErase.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdErase.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdErase.Location = new System.Drawing.Point(244, 49);
            this.cmdErase.Name = "cmdErase";
            this.cmdErase.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdErase.Size = new System.Drawing.Size(108, 27);
            this.cmdErase.TabIndex = 4;
            this.cmdErase.Text = "cmdErase";
            this.cmdErase.UseVisualStyleBackColor = true;
            this.cmdErase.Click += new System.EventHandler(this.cmdErase_Click);
            // 
            // lblSource
            // 
            this.lblSource.BackColor = System.Drawing.SystemColors.Control;
            this.lblSource.Cursor = System.Windows.Forms.Cursors.Default;
            this.lblSource.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSource.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblSource.Location = new System.Drawing.Point(6, 19);
            this.lblSource.Name = "lblSource";
            this.lblSource.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lblSource.Size = new System.Drawing.Size(68, 17);
            this.lblSource.TabIndex = 0;
            this.lblSource.Text = "lblSource";
            // 
            // txtDisplay
            // 
            this.txtDisplay.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtDisplay.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.txtDisplay.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtDisplay.Location = new System.Drawing.Point(13, 339);
            this.txtDisplay.Multiline = true;
            this.txtDisplay.Name = "txtDisplay";
            this.txtDisplay.ReadOnly = true;
            this.txtDisplay.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtDisplay.Size = new System.Drawing.Size(624, 158);
            this.txtDisplay.TabIndex = 5;
            // 
            // cmdCancel
            // 
            this.cmdCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdCancel.BackColor = System.Drawing.SystemColors.Control;
            this.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdCancel.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdCancel.Location = new System.Drawing.Point(577, 547);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdCancel.Size = new System.Drawing.Size(80, 27);
            this.cmdCancel.TabIndex = 2;
            this.cmdCancel.Text = "cmdCancel";
            this.cmdCancel.UseVisualStyleBackColor = true;
            // 
            // cmdOK
            // 
            this.cmdOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdOK.BackColor = System.Drawing.SystemColors.Control;
            this.cmdOK.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdOK.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdOK.Location = new System.Drawing.Point(491, 547);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdOK.Size = new System.Drawing.Size(80, 27);
            this.cmdOK.TabIndex = 1;
            this.cmdOK.Text = "cmdOK";
            this.cmdOK.UseVisualStyleBackColor = true;
            this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
            // 
            // frmConfigAndTest
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(666, 582);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmdOK);
            this.Controls.Add(this.SSTab1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmConfigAndTest";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "frmConfigAndTest";
            this.Load += new System.EventHandler(this.frmConfigAndTest_Load);
            this.Shown += new System.EventHandler(this.frmConfigAndTest_Shown);
            this.SSTab1.ResumeLayout(false);
            this._SSTab1_TabPage0.ResumeLayout(false);
            this._SSTab1_TabPage0.PerformLayout();
            this.fraAutoRecycle.ResumeLayout(false);
            this._SSTab1_TabPage1.ResumeLayout(false);
            this._SSTab1_TabPage1.PerformLayout();
            this.fraTest.ResumeLayout(false);
            this.fraTest.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.updEraseLength)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.updPressure)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.updFastEraseStrobe)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.updEraseStrobe)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.updPrintStrobe)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        /// <summary>
        /// Appends by moving the caret to the end and replacing the empty selection, which keeps
        /// the box scrolled to the newest line. Each message gets a CRLF.
        /// </summary>
        public void Display(string msg)
        {
            this.txtDisplay.SelectionStart = this.txtDisplay.Text.Length;
            this.txtDisplay.SelectedText = msg + "\r\n";
        }
        /// <summary>
        /// Empties the log box; ReadAll and Clear call it before writing.
        /// </summary>
        public void ClearDisplay() => this.txtDisplay.ResetText();
        /// <summary>
        /// The arguments go through string.Format, so any literal braces in the format must be
        /// doubled.
        /// </summary>
        public void Display(string format, params object[] args) => Display(string.Format(format, args));

        /// <summary>
        /// The order matters: load the stored parameters, translate captions, fill the lists, set
        /// spinner defaults and control visibility, and copy the stored values into the checkboxes
        /// last.
        /// </summary>
        private void frmConfigAndTest_Load(object sender, EventArgs e)
        {
            // Parameters are read from the driver's config here; nothing is written back until OK.
            GParam ParamCfg = new GParam(_printerDriver._config);
            LoadMessages();

            // Remplir la combobox des source des bons
            cmbSource.Items.Add(new TicketSource(TransportPosition.PrintUnit));
            // Recycle retraction is offered when the Recyclage utilisation bit is present or when
            // the printer is a CUBE.
            if (_printerDriver.IsPresent(UtilisationBits.Recyclage) || _printerDriver.Printer.PrinterType.Code == EPrinterType.GCoderCUBE)
            {
                cmbSource.Items.Add(new TicketSource(TransportPosition.RecycleRetraction));
            }
            if (_printerDriver.IsPresent(UtilisationBits.MotorizedLeporello))
            {
                cmbSource.Items.Add(new TicketSource(TransportPosition.MotorizedLeporello));
            }
            if (_printerDriver.IsPresent(UtilisationBits.MotorizedLeporello2))
            {
                cmbSource.Items.Add(new TicketSource(TransportPosition.MotorizedLeporello2));
            }
            // With the MotorizedLeporello3 bit, all three stacks are listed; otherwise the
            // AutomaticPickup bit adds only Stack1; with neither, no stack is listed. PrintUnit is
            // always added first, so index 0 is always valid.
            if (_printerDriver.IsPresent(UtilisationBits.MotorizedLeporello3))
            {
                cmbSource.Items.Add(new TicketSource(TransportPosition.Stack1));
                cmbSource.Items.Add(new TicketSource(TransportPosition.Stack2));
                cmbSource.Items.Add(new TicketSource(TransportPosition.Stack3));
            }
            else if (_printerDriver.IsPresent(UtilisationBits.AutomaticPickup))
            {
                cmbSource.Items.Add(new TicketSource(TransportPosition.Stack1));
            }

            // Remplir la combobox des patterns
            cmbPrintTest.Items.Add(new TestPattern (frmConfigAndTest.TestPattern.TestEnum.Version));
            // The items are added in TestEnum order, so index 0, which InitPrintTestTab selects
            // first, is the Version pattern.
            cmbPrintTest.Items.Add(new TestPattern(frmConfigAndTest.TestPattern.TestEnum.Black));
            cmbPrintTest.Items.Add(new TestPattern(frmConfigAndTest.TestPattern.TestEnum.Geometry));
            // Opens on the parameters tab, or on the tests tab when the parameters tab was
            // removed.
            SSTab1.SelectedIndex = 0;
            // bReset true loads each coder default. chkMetamorphosis starts unchecked, so the
            // print spinner uses the PrintStrobe setting.
            InitStrobeSettings(bReset: true);
            // For example, _nbTrays of 1 hides Stack2 and Stack3, while 0 also hides Stack1.
            if (_nbTrays != 3)
            {
                if (_nbTrays == 0)
                {
                    chkRecycleStack1.Visible = false;
                }
                chkRecycleStack2.Visible = false;
                chkRecycleStack3.Visible = false;
            }

            // Option Ejection Rapide uniquement pour Coder Unlimited 1S et Coder Unlimited 3S
            chkHiSpeedEject.Visible = _printerDriver.IsCoderUnlimited1Sor3S;

            // Hidden checkboxes still receive their stored values, so OK writes them back
            // unchanged through GetParamValues.
            ApplyValues(ParamCfg);
        }

        /// <summary>
        /// The tests tab can already be selected when the form first appears, when no tab-change
        /// event fires, so Shown runs the same initialisation.
        /// </summary>
        private void frmConfigAndTest_Shown(object sender, EventArgs e)
        {
            InitPrintTestTab();
        }

        private void SSTab1_SelectedIndexChanged(object sender, EventArgs e)
        {
            InitPrintTestTab();
        }

        /// <summary>
        /// Default selections are applied only the first time the tests tab opens; later visits
        /// keep whatever the user picked.
        /// </summary>
        private bool bPrintTestTabAlreadyShown = false;

        /// <summary>
        /// Setting cmbSource.SelectedIndex raises its SelectedIndexChanged, which runs
        /// UpdateTestPrintFrame. CheckStatus then reconnects every time the tests tab is shown.
        /// </summary>
        private void InitPrintTestTab()
        {
            if (SSTab1.SelectedTab == this._SSTab1_TabPage1)
            {
                if (!bPrintTestTabAlreadyShown)
                {
                    bPrintTestTabAlreadyShown = true;
                    cmbSource.SelectedIndex = 0;
                    cmbPrintTest.SelectedIndex = 0;
                }
                CheckStatus();
            }
        }

        /// <summary>
        /// Shared by Load, Load From and Default to copy a GParam into the checkboxes; it does not
        /// touch the spinners.
        /// </summary>
        private void ApplyValues(GParam ParamCfg)
        {
            chkDeleteExpiredLevels.Checked = ParamCfg.DeleteExpiredLevels;
            chkReadInfraredBarCode.Checked = ParamCfg.ReadInfraredBarCode;
            chkHiSpeedEject.Checked = ParamCfg.HiSpeedEject;
            chkRecycleUp.Checked = ParamCfg.RecycleUp;
            chkRecycleFront.Checked = ParamCfg.RecycleFront;
            chkRecycleStack1.Checked = ParamCfg.RecycleStack1;
            chkRecycleStack2.Checked = ParamCfg.RecycleStack2;
            chkRecycleStack3.Checked = ParamCfg.RecycleStack3;
        }

        #endregion
        #region ------------- gestion de l'IHM

        /// <summary>
        /// The Cancel button has no handler and carries DialogResult.Cancel from the designer, so
        /// only this path saves to the driver's config.
        /// </summary>
        private void cmdOK_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            GParam ParamCfg = GetParamValues();
            ParamCfg.Save(_printerDriver._config);

            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Starts from a new GParam, so any field not copied here keeps the value that GParam's
        /// constructor gives it.
        /// </summary>
        private GParam GetParamValues()
        {
            GParam ParamCfg = new GParam();

            ParamCfg.DeleteExpiredLevels = chkDeleteExpiredLevels.Checked;
            ParamCfg.ReadInfraredBarCode = chkReadInfraredBarCode.Checked;
            ParamCfg.HiSpeedEject = chkHiSpeedEject.Checked;
            ParamCfg.RecycleFront = chkRecycleFront.Checked;
            ParamCfg.RecycleStack1 = chkRecycleStack1.Checked;
            ParamCfg.RecycleStack2 = chkRecycleStack2.Checked;
            ParamCfg.RecycleStack3 = chkRecycleStack3.Checked;
            ParamCfg.RecycleUp = chkRecycleUp.Checked;

            return ParamCfg;
        }

        /// <summary>
        /// Moves the ticket to Output, reads and logs the full directory, then sends it back to the
        /// print unit without ejecting it. For the retraction source, no transport is done in
        /// either direction.
        /// </summary>
        private void cmdRead_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            using (WaitCursor waitCursor = new WaitCursor(this))
            {
                if (!CheckStatus())
                {
                    return;
                }

                if (!GetTicket(TransportPosition.Output))
                {
                    return;
                }

                ReadAndDisplayKC(bExternal: this.IsSourceExternal(), serialOnly: false);
                EjectTicketIfNonExternal(withEjection: false);
            }
        }

        /// <summary>
        /// Clears the log and sends the current checkbox configuration. It then reads only the
        /// serial line of each ticket and ejects it, looping until GetTicket fails and logs its
        /// error or an ejection fails. UpdateTestPrintFrame enables this button only for stack
        /// sources.
        /// </summary>
        private void cmdReadAll_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            using (WaitCursor waitCursor = new WaitCursor(this))
            {
                if (!CheckStatus())
                {
                    return;
                }
                ClearDisplay();

                // A failure here is logged by SendConfiguration, and the loop still runs.
                this.SendConfiguration();

                while (GetTicket(TransportPosition.Output))
                {
                    ReadAndDisplayKC(bExternal: this.IsSourceExternal(), serialOnly: true);
                    if (!EjectTicketIfNonExternal(withEjection: true))
                    {
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// Brings the ticket to the Recycle position, then erases it at the print unit using the
        /// current spinner values. An erase error is logged rather than thrown.
        /// </summary>
        private void cmdErase_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            using (WaitCursor waitCursor = new WaitCursor(this))
            {
                if (!CheckStatus())
                {
                    return;
                }

                if (!GetTicket(TransportPosition.Recycle))
                {
                    return;
                }
                GData.PrintParameters printParameters = this.GetPrintParameters();
                try
                {
                    _printerDriver.EraseTicketThermoRewrite(printParameters, TransportPosition.PrintUnit);
                }
                catch (Exception e)
                {
                    HandleException(e);
                }
            }
        }

        /// <summary>
        /// Ejects the ticket through CleanOut with no position and no options; errors are logged.
        /// </summary>
        private void cmdEject_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            using (WaitCursor waitCursor = new WaitCursor(this))
            {
                if (!CheckStatus())
                {
                    return;
                }
                this.EjectTicket(withEjection: true);
            }
        }

        /// <summary>
        /// Assumes a TicketSource is selected. InitPrintTestTab selects index 0 before any caller
        /// runs.
        /// </summary>
        private TicketSource GetTicketSource() => (TicketSource) cmbSource.SelectedItem;

        /// <summary>
        /// For this source the ticket is treated as already in place, so GetTicket and
        /// EjectTicketIfNonExternal skip all transport.
        /// </summary>
        private bool IsSourceExternal() => GetTicketSource().Source == TransportPosition.RecycleRetraction;

        /// <summary>
        /// Returns true without moving anything for the retraction source. Otherwise it transports
        /// from the selected source to destPos, using Play for leporello sources. A transport error
        /// is logged and returns false.
        /// </summary>
        private bool GetTicket(TransportPosition destPos)
        {
            if (this.IsSourceExternal())
            {
                return true;
            }
            TicketSource ticketSource = GetTicketSource();
            TransportPosition sourcePos = ticketSource.Source;
            TransportOptions opts = ticketSource.IsLeporello ? TransportOptions.Play : TransportOptions.NoOptionsSelected;
            try
            {
                _printerDriver.co460.Transport(sourcePos, destPos, opts);
            }
            catch (Exception e)
            {
                HandleException(e);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Brings the ticket to Recycle, starts a data download from Recycle to the print unit,
        /// draws the chosen pattern and writes the card. The Metamorphosis coding option is passed
        /// only when that checkbox is ticked.
        /// </summary>
        private void cmdPrintTest_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            using (WaitCursor waitCursor = new WaitCursor(this))
            {
                if (!CheckStatus())
                {
                    return;
                }

                if (!GetTicket(TransportPosition.Recycle))
                {
                    return;
                }

                GData.PrintParameters printParameters = this.GetPrintParameters();

                TestPattern.TestEnum testType = ((TestPattern) this.cmbPrintTest.SelectedItem).Type;

                CodingOptions codingOptions = CodingOptions.NoOptionSelected;
                if (this.chkMetamorphosis.Checked)
                {
                    codingOptions = CodingOptions.Metamorphosis;
                }
                try
                {
                    _printerDriver.co460.StartTicketDataDownload(
                        sourcePos: TransportPosition.Recycle,
                        destPos: TransportPosition.PrintUnit);
                    // The TestEnum value is sent as the pattern byte: Version is 0, Black is 1 and
                    // Geometry is 2.
                    _printerDriver.co460.DrawTestPattern((byte)testType);
                    _printerDriver.co460.WriteCard(SensorFlags.NoOptionSelected, codingOptions, CodingErrorOption.NoOptionSelected, (byte)printParameters.HeatingTime, (byte)printParameters.Pressure, (byte)printParameters.FastEraseTime);
                }
                catch (Exception e)
                {
                    HandleException(e);
                }
            }
        }

        /// <summary>
        /// Arguments in order: the metamorphosis flag, then the print strobe, erase strobe, fast
        /// erase strobe, pressure and erase length spinners, each decimal truncated to int.
        /// </summary>
        private GData.PrintParameters GetPrintParameters() => new GData.PrintParameters(chkMetamorphosis.Checked, (int)this.updPrintStrobe.Value, (int)this.updEraseStrobe.Value, (int)this.updFastEraseStrobe.Value, (int)this.updPressure.Value, (int)this.updEraseLength.Value);

        /// <summary>
        /// Logs the driver's version string after a successful status check.
        /// </summary>
        private void cmdVersions_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            using (WaitCursor waitCursor = new WaitCursor(this))
            {
                if (!CheckStatus())
                {
                    return;
                }
                Display(_printerDriver.GetVersionString());
            }
        }

        /// <summary>
        /// After rescanning, logs the versions again and recomputes button states, since the
        /// present-feature bits feed UpdateTestPrintFrame. The source list filled in Load is left
        /// as it is.
        /// </summary>
        private void cmdScanHardware_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            using (WaitCursor waitCursor = new WaitCursor(this))
            {
                if (CheckStatus())
                {
                    try
                    {
                        _printerDriver.RescanUtilisation();
                        Display(_printerDriver.GetVersionString());
                        UpdateTestPrintFrame();
                        DisplayResultMessage(eventSender, success: true);
                    }
                    catch (Exception e)
                    {
                        HandleException(e);
                    }
                }
            }
        }

        /// <summary>
        /// The first wait cursor covers only the status check, so the normal cursor is back while
        /// the file dialog is open. The filter and start folder come from the driver and printer
        /// type.
        /// </summary>
        private void cmdLoadFirmware_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            using (WaitCursor waitCursor = new WaitCursor(this))
            {
                if (!CheckStatus())
                {
                    return;
                }
            }
            OpenFileDialog openFileDialog = new OpenFileDialog();
            openFileDialog.Filter = _printerDriver.GetFirmwareFilenameFilter();
            openFileDialog.InitialDirectory = _printerDriver.Printer.PrinterType.GetFirmwareUpdateDirectory();

            if (openFileDialog.ShowDialog() != DialogResult.OK)
            {
                return;
            }

            // Repaints the area the dialog covered before the update call blocks this thread.
            this.Refresh();
            using (WaitCursor waitCursor = new WaitCursor(this))
            {
                // The success flag returned by the update becomes the Success or Failed line in
                // the log.
                bool ok = frmFirmwareUpdate.UpdateSingleFirmware(_printerDriver, new GFirmwareUpdate(openFileDialog.FileName));
                DisplayResultMessage(eventSender, success: ok);
            }
        }

        /// <summary>
        /// Reads the ticket directory through a BLLCo460 wrapper that is disposed right after the
        /// read. The reading unit depends on bExternal, and the read flags come from access
        /// control. A read error is logged and returns false.
        /// </summary>
        private bool ReadAndDisplayKC(bool bExternal, bool serialOnly)
        {
            GKDLibCS.Directory directory;
            using (BLLCo460 bllCo460 = new BLLCo460(_printerDriver.co460))
            {
                try
                {
                    directory = bllCo460.ReadDirectory(BLLDevice.MakeReadingUnit(isExternal: bExternal), GSDControl.GAccessControl.GetBllReadFlags());
                }
                catch (Exception inner)
                {
                    Display(new DevStatusAndInfo(inner).ToString());
                    return false;
                }
            }

            //display the directory
            Display(directory.Descriptor.ToStringWithLuhnNumber());
            // With serialOnly, only the descriptor line with its Luhn number is logged. Otherwise
            // the serial number properties follow, then one line per directory entry.
            if (!serialOnly)
            {
                foreach (DisplayProperty item in GKDEncode.GetSerialNumberInfo(directory))
                {
                    // {0,-25} left-aligns each name in 25 characters, so the values line up in the
                    // Courier New log box.
                    Display("\t{0,-25}: {1}", item.Name, item.Value);
                }

                foreach (DirectoryEntry directoryEntry in directory.Entries)
                {
                    Display("  Level {0}: {1} - {2}", directoryEntry.LayerNumber, directoryEntry.ApplicationNumber, (directoryEntry.CompanyNumber));
                }
            }
            return true;
        }

        /// <summary>
        /// Shortcut for the overload with no extra information text.
        /// </summary>
        private void DisplayResultMessage(Object sender, bool success)
        {
            DisplayResultMessage(sender, success, null);
        }

        /// <summary>
        /// Builds the line from the sender's caption, cleaned by the translator, plus the global
        /// Success or Failed text and an optional info suffix. A sender that is not a Control logs
        /// nothing.
        /// </summary>
        private void DisplayResultMessage(Object sender, bool success, string info)
        {
            Control ctrl = sender as Control;
            if (ctrl == null)
            {
                return;
            }

            string msg = GGlobal.GU.Translator.GetCleanMessage(ctrl.Text) + " : " + GGlobal.GU.Translator.GetGlobalMessage(success ? GUI.GDeclaration.EGGUIDglobalMessages.Success : GUI.GDeclaration.EGGUIDglobalMessages.Failed);
            if (!String.IsNullOrEmpty(info))
            {
                msg += " - " + info;
            }

            Display(msg);
        }

        /// <summary>
        /// Same caption-based line as DisplayResultMessage, but ends with this dialog's Done
        /// message.
        /// </summary>
        private void DisplayDone(Object sender)
        {
            Control ctrl = sender as Control;
            if (ctrl == null)
            {
                return;
            }

            string msg = GGlobal.GU.Translator.GetCleanMessage(ctrl.Text) + " : " + FindMsg(MsgEnum.Done);
            Display(msg);
        }

        /// <summary>
        /// Always clears the log. Only while Ctrl and Alt are held does it also connect the coder
        /// and clear the device permission table, logging the first failure and stopping there.
        /// </summary>
        private void cmdClear_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            ClearDisplay();

            // The mask test needs both Ctrl and Alt down; either key alone fails, while extra keys
            // such as Shift do not matter.
            if ((Control.ModifierKeys & (Keys.Control | Keys.Alt)) == (Keys.Control | Keys.Alt))
            {
                try
                {
                    _printerDriver.ConnectCoder(3);
                }
                catch (Exception e)
                {
                    Display("Connection failed: " + e.Message);
                    return;
                }

                try
                {
                    ((Bll4)_printerDriver.co460.Bll4Device).ClearPermissionTable();
                }
                catch (Exception e)
                {
                    Display("ClearPermissionTable failed: " + e.Message);
                    return;
                }

                Display("ClearPermissionTable: Success");
            }
        }

        /// <summary>
        /// Runs five round trips between the print unit and Recycle. The first transport error
        /// stops the loop, is logged, and skips the Done line.
        /// </summary>
        private void cmdCleanHead_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            using (WaitCursor waitCursor = new WaitCursor(this))
            {
                if (!CheckStatus())
                {
                    return;
                }

                try
                {
                    for (int i = 0; i < 5; i++)
                    {
                        _printerDriver.co460.Transport(TransportPosition.PrintUnit, TransportPosition.Recycle);
                        _printerDriver.co460.Transport(TransportPosition.Recycle, TransportPosition.PrintUnit);
                    }
                }
                catch (Exception e)
                {
                    HandleException(e);
                    return;
                }

                DisplayDone(eventSender);
            }
        }

        /// <summary>
        /// Returns true without moving anything for the retraction source, so ReadAll's loop
        /// condition depends only on GetTicket there.
        /// </summary>
        private bool EjectTicketIfNonExternal(bool withEjection)
        {
            if (this.IsSourceExternal())
            {
                return true;
            }
            return this.EjectTicket(withEjection);
        }

        /// <summary>
        /// withEjection true ejects through CleanOut and logs any error. False transports the
        /// ticket from Recycle back to the print unit, and an error there only makes the method
        /// return false, with no log line.
        /// </summary>
        private bool EjectTicket(bool withEjection)
        {
            try
            {
                if (withEjection)
                {
                    _printerDriver.co460.CleanOut(TransportPosition.NoPosition, CleanOutOptions.NoOptionsSelected, false);
                }
                else
                {
                    _printerDriver.co460.Transport(TransportPosition.Recycle, TransportPosition.PrintUnit, TransportOptions.NoOptionsSelected);
                }
            }
            catch (Exception e)
            {
                if (withEjection)
                {
                    HandleException(e);
                }
                return false;
            }
            return true;
        }

        /// <summary>
        /// Reached once InitPrintTestTab first selects an item, and again on each user change of
        /// source.
        /// </summary>
        private void cmbSource_SelectedIndexChanged(System.Object eventSender, System.EventArgs eventArgs)
        {
            UpdateTestPrintFrame();
        }

        /// <summary>
        /// Example: Stack2 with the AP bit gives Print, Erase, Read and Read All. A motorized
        /// leporello gives Print only, not Erase or Read. Recycle retraction gives Read only, with
        /// Print, Erase and Read All disabled. Reading barcodes is allowed only from the print
        /// unit.
        /// </summary>
        private void UpdateTestPrintFrame()
        {
            TicketSource ticketSource = GetTicketSource();
            TransportPosition src = ticketSource.Source;

            bool bAllowPrintTest = src != TransportPosition.RecycleRetraction;
            bool bAllowRead;
            switch (src)
            {
                case TransportPosition.MotorizedLeporello:
                case TransportPosition.MotorizedLeporello2:
                    bAllowRead = false;
                    break;
                case TransportPosition.RecycleRetraction:
                    bAllowRead = true;
                    break;
                default:
                    bAllowRead = _printerDriver.IsPresent(UtilisationBits.AP) || _printerDriver.Printer.PrinterType.Code == EPrinterType.GCoderCUBE;
                    break;
            }

            cmdPrintTest.Enabled = bAllowPrintTest;
            cmdErase.Enabled = ticketSource.IsThermoRewrite;
            cmdReadAll.Enabled = bAllowRead && (src == TransportPosition.Stack1 || src == TransportPosition.Stack2 || src == TransportPosition.Stack3);
            cmdRead.Enabled = bAllowRead;
            cmdReadBarCode.Visible = _printerDriver.IsBarCodeReaderPresent;
            cmdReadBarCode.Enabled = src == TransportPosition.PrintUnit;
            // Unchecking raises CheckedChanged, so InitStrobeSettings switches the print spinner
            // back to the PrintStrobe range before the checkbox is disabled.
            if (!ticketSource.IsThermoRewrite)
            {
                chkMetamorphosis.Checked = false;
            }

            chkMetamorphosis.Enabled = ticketSource.IsThermoRewrite;
            lblEraseLength.Enabled = ticketSource.IsThermoRewrite;
            updEraseLength.Enabled = ticketSource.IsThermoRewrite;
            lblEraseStrobe.Enabled = ticketSource.IsThermoRewrite;
            updEraseStrobe.Enabled = ticketSource.IsThermoRewrite;
            
        }

        /// <summary>
        /// Writes the current checkbox values to the chosen file through GConfig; the driver's own
        /// config is not changed.
        /// </summary>
        private void cmdSaveAs_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            SaveFileDialog saveFileDialog = new SaveFileDialog();

            saveFileDialog.Filter = GParam.SAVE_LOAD_FILTER;
            saveFileDialog.FilterIndex = 1;

            // affiche la boite de dialogue pour enregistrer le fichier
            if (saveFileDialog.ShowDialog() != DialogResult.OK)
            {
                return;
            }

            GConfig iniFile = new GConfig(saveFileDialog.FileName, true);
            GParam ParamCfg = GetParamValues();
            ParamCfg.Save(iniFile);
        }

        /// <summary>
        /// Only updates the checkboxes from the chosen file; nothing is stored until OK is clicked.
        /// </summary>
        private void cmdLoadFrom_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            OpenFileDialog openFileDialog = new OpenFileDialog();

            openFileDialog.Filter = GParam.SAVE_LOAD_FILTER;
            openFileDialog.FilterIndex = 1;

            // affiche la boite de dialogue pour ouvrir le fichier
            if (openFileDialog.ShowDialog() != DialogResult.OK)
            {
                return;
            }

            GConfig iniFile = new GConfig(openFileDialog.FileName, true);
            GParam ParamCfg = new GParam(iniFile);
            ApplyValues(ParamCfg);
        }

        /// <summary>
        /// A new GParam supplies the default values for every checkbox.
        /// </summary>
        private void cmdDefault_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            ApplyValues(new GParam());
        }

        #endregion

        /// <summary>
        /// Sends the current configuration first, then reads card data at the print unit with the
        /// IR sensor flag. Each returned block is logged as ASCII text.
        /// </summary>
        private void cmdReadBarCode_Click(object sender, EventArgs e)
        {
            using (WaitCursor waitCursor = new WaitCursor(this))
            {
                if (!CheckStatus())
                {
                    return;
                }
                SendConfiguration();
                PhysicalCardDataCollection barcodes;
                try
                {
                    barcodes = _printerDriver.co460.ReadCardData(TransportPosition.PrintUnit, SensorFlags.IR, ReadFlags.NoOptionSelected);
                }
                catch (Exception ex)
                {
                    HandleException(ex);
                    return;
                }
                finally
                {
                    // A finally block also runs on the return from the catch, so the ticket goes
                    // back to the print unit after a failed read too.
                    EjectTicket(withEjection: false);
                }
                foreach (PhysicalCardData pcd in barcodes)
                {
                    // Each item is cast to Co460BarcodeBlock, so this loop expects only barcode
                    // blocks from the IR read.
                    Co460BarcodeBlock cbb = (Co460BarcodeBlock)pcd;
                    Display(Encoding.ASCII.GetString(cbb.BlockData));
                }
            }
        }

        /// <summary>
        /// Logs the exception through DevStatusAndInfo's text rather than showing a message box.
        /// </summary>
        private void HandleException(Exception ex)
        {
            Display(new DevStatusAndInfo(ex).ToString());
        }

        /// <summary>
        /// Connects, then refreshes control states before looking at the result. Error logs the
        /// status and returns false. Any other non-success code is logged but still returns true,
        /// and Success logs nothing.
        /// </summary>
        private bool CheckStatus()
        {
            var devStatusAndInfo = _printerDriver.ConnectCo460(1);
            UpdateTestPrintFrame();

            if (devStatusAndInfo.Code == ERequestStatus.Error)
            {
                Display(devStatusAndInfo.ToString());
                return false;
            }

            if (devStatusAndInfo.Code != ERequestStatus.Success)
            {
                Display(devStatusAndInfo.ToString());
            }
            return true;
        }

        /// <summary>
        /// Sends the checkbox values currently on screen, not the saved config. A failure is logged
        /// and returns false.
        /// </summary>
        private bool SendConfiguration()
        {
            var gParam = GetParamValues();
            try
            {
                _printerDriver.SendConfiguration(gParam);
            }
            catch (Exception ex)
            {
                this.HandleException(ex);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Keeps the current spinner values where they fit the new ranges; see InitNumericUpDown.
        /// </summary>
        private void chkMetamorphosis_CheckedChanged(object sender, EventArgs e)
        {
            InitStrobeSettings(false);
        }

        /// <summary>
        /// Metamorphosis enables the fast-erase spinner and switches the print spinner between the
        /// FastPrintStrobe and PrintStrobe settings. The erase strobe, fast erase strobe and
        /// pressure ranges are applied in both cases.
        /// </summary>
        private void InitStrobeSettings(bool bReset)
        {
            bool bMetamorph = chkMetamorphosis.Checked;
            updFastEraseStrobe.Enabled = bMetamorph;
            lblFastEraseStrobe.Enabled = bMetamorph;
            if (bMetamorph)
            {
                InitNumericUpDown(updPrintStrobe, CoderUnlimited.FastPrintStrobe, bReset);
            }
            else
            {
                InitNumericUpDown(updPrintStrobe, CoderUnlimited.PrintStrobe, bReset);
            }
            InitNumericUpDown(updEraseStrobe, CoderUnlimited.EraseStrobe, bReset);
            InitNumericUpDown(updFastEraseStrobe, CoderUnlimited.FastEraseStrobe, bReset);
            InitNumericUpDown(updPressure, CoderUnlimited.Pressure, bReset);
        }

        /// <summary>
        /// The value is settled before the range changes because NumericUpDown rejects a Value
        /// outside Minimum to Maximum. Example: current 120 with a new range of 50 to 100 is out of
        /// range, so it falls back to the setting's default.
        /// </summary>
        private void InitNumericUpDown(NumericUpDown updown, CoderSetting coderSetting, bool bReset)
        {
            int value;
            if (bReset)
            {
                value = coderSetting.DefaultValue;
            }
            else
            {
                value = (int)updown.Value;
            }
            // This check also covers a reset default that lies outside its own range, although the
            // default is used again anyway.
            if (value < coderSetting.MinValue || value > coderSetting.MaxValue)
            {
                value = coderSetting.DefaultValue;
            }
            updown.Minimum = coderSetting.MinValue;
            updown.Maximum = coderSetting.MaxValue;
            updown.Value = value;
        }

        /// <summary>
        /// Suggests a file in the application's current path, named with today's date as yyyyMMdd.
        /// A write error is shown in a message box instead of the log.
        /// </summary>
        private void cmdSaveLogAs_Click(object sender, EventArgs e)
        {
            SaveFileDialog saveFileDialog = new SaveFileDialog();

            saveFileDialog.InitialDirectory = GGlobal.GB.GCurrentPath;
            saveFileDialog.FileName = "Expl_Client_" + DateTime.Now.ToString("yyyyMMdd") + ".txt";
            // affiche la boite de dialogue pour enregistrer le fichier
            if (saveFileDialog.ShowDialog() != DialogResult.OK)
            {
                return;
            }

            try
            {
                File.WriteAllText(saveFileDialog.FileName, txtDisplay.Text);
            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.Message);
            }
        }

        /// <summary>
        /// Each value is a message key in this dialog's message set, so the numbers must match the
        /// translation entries.
        /// </summary>
        private enum MsgEnum
        {
            Title = 0,
            DisplayFirmwareVersion = 1,
            LoadDefaultValues = 2,
            Metamorphosis = 5,
            StrobePrint = 7,
            StrobeErase = 8,
            StrobeFastErase = 10,
            cmdLoadFirmware = 12,
            fraPrintTest = 13,
            lblSource = 14,
            cmdRecycle = 15,
            cmdPrint = 16,
            cmdErase = 17,
            cmdEject = 18,
            cmdRead = 19,
            cmdLoadFrom = 20,
            cmdSaveAs = 21,
            fraAutoRecycle = 22,
            chkPreInsert = 23,
            tabParameters = 24,
            tabTests = 25,
            cmdCleanHead = 26,
            EraseLength = 30,
            chkDeleteExpiredLevels = 33,
            cmdReadAll = 34,
            Done = 35,
            lblPressure = 36,
            chkReadInfraredBarCode = 38,
            cmdScanHardware = 39,
            cmdReadBarcode = 40,
            chkHiSpeedEject = 41,
        }

        /// <summary>
        /// The TestEnum value serves both as the label key in the test-pattern message set and as
        /// the byte sent to DrawTestPattern.
        /// </summary>
        private class TestPattern
        {
            public enum TestEnum
            {
                Version = 0,
                Black = 1,
                Geometry = 2,
            }
            private TestEnum _type;
            private string _label;

            public TestPattern(TestEnum type)
            {
                this._type = type;
                this._label = this.GetMessage(type);
            }

            public TestEnum Type => this._type;

            public override string ToString() => this._label;

            private string GetMessage(TestEnum msg) => GGlobal.MMessage.FindMessage((int)MessageSet.gco_TestPattern, (int)msg);
        }

        /// <summary>
        /// Shows the wait cursor on the form for the length of a using block. Dispose always
        /// restores the default cursor, whatever the form's cursor was before.
        /// </summary>
        private class WaitCursor : IDisposable
        {
            private Form _form;
            public WaitCursor(Form form)
            {
                _form = form;
                form.Cursor = Cursors.WaitCursor;
            }

            public void Dispose() => _form.Cursor = Cursors.Default;
        }
    }
}

namespace Torvozo.CRMApplication
{
    internal partial class PropertySheetOrderPayment
    {
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelB2CCustomer;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneB2CCustomer;
        private System.Windows.Forms.Label labelReference;
        private System.Windows.Forms.TextBox textBoxReference;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelExternalRef;
        private System.Windows.Forms.TextBox textBoxExternalRef;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelOrderPaymentDate;
        private System.Windows.Forms.DateTimePicker dateTimePickerOrderPaymentDate;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelEncashmentDate;
        private System.Windows.Forms.DateTimePicker dateTimePickerEncashmentDate;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelValidityEndDate;
        private System.Windows.Forms.DateTimePicker dateTimePickerValidityEndDate;
        private System.Windows.Forms.CheckBox checkBoxValidityEndDateUnknown;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelPaymentType;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneRelationPaymentType;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelAmount;
        private System.Windows.Forms.NumericUpDown numericUpDownAmount;
        private System.Windows.Forms.ComboBox comboBoxCurrency;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelComment;
        private System.Windows.Forms.TextBox textBoxComment;
        private TorvoZo.Windows.Forms.MandatoryPanel mandatoryPanelB2CCustomer;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel;

        private void InitializeComponent()
        {
            this.massEditionLabelB2CCustomer = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.oneToOneB2CCustomer = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.labelReference = new System.Windows.Forms.Label();
            this.textBoxReference = new System.Windows.Forms.TextBox();
            this.massEditionLabelExternalRef = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.textBoxExternalRef = new System.Windows.Forms.TextBox();
            this.massEditionLabelOrderPaymentDate = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.dateTimePickerOrderPaymentDate = new System.Windows.Forms.DateTimePicker();
            this.massEditionLabelEncashmentDate = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.dateTimePickerEncashmentDate = new System.Windows.Forms.DateTimePicker();
            this.massEditionLabelValidityEndDate = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.dateTimePickerValidityEndDate = new System.Windows.Forms.DateTimePicker();
            this.checkBoxValidityEndDateUnknown = new System.Windows.Forms.CheckBox();
            this.massEditionLabelPaymentType = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.oneToOneRelationPaymentType = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.massEditionLabelAmount = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.numericUpDownAmount = new System.Windows.Forms.NumericUpDown();
            this.comboBoxCurrency = new System.Windows.Forms.ComboBox();
            this.massEditionLabelComment = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.textBoxComment = new System.Windows.Forms.TextBox();
            this.mandatoryPanelB2CCustomer = new TorvoZo.Windows.Forms.MandatoryPanel();
            this.tableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.panelUserControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel
            // 
            this.tableLayoutPanel.ColumnCount = 2;
            this.tableLayoutPanel.RowCount = 11;
            this.tableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel.Padding = new System.Windows.Forms.Padding(8);
            this.tableLayoutPanel.Name = "tableLayoutPanel";
            this.massEditionLabelB2CCustomer.AutoSize = true;
            this.massEditionLabelB2CCustomer.Name = "massEditionLabelB2CCustomer";
            this.tableLayoutPanel.Controls.Add(this.massEditionLabelB2CCustomer, 0, 0);
            this.oneToOneB2CCustomer.Name = "oneToOneB2CCustomer";
            this.oneToOneB2CCustomer.Width = 320;
            this.oneToOneB2CCustomer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.mandatoryPanelB2CCustomer.Size = new System.Drawing.Size(324, 28);
            this.mandatoryPanelB2CCustomer.Controls.Add(this.oneToOneB2CCustomer);
            this.tableLayoutPanel.Controls.Add(this.mandatoryPanelB2CCustomer, 1, 0);
            this.oneToOneB2CCustomer.BrowseButtonClicked += new System.EventHandler(this.oneToOneB2CCustomer_BrowseButtonClicked);
            this.labelReference.AutoSize = true;
            this.labelReference.Name = "labelReference";
            this.tableLayoutPanel.Controls.Add(this.labelReference, 0, 1);
            this.textBoxReference.Name = "textBoxReference";
            this.textBoxReference.Width = 320;
            this.tableLayoutPanel.Controls.Add(this.textBoxReference, 1, 1);
            this.massEditionLabelExternalRef.AutoSize = true;
            this.massEditionLabelExternalRef.Name = "massEditionLabelExternalRef";
            this.tableLayoutPanel.Controls.Add(this.massEditionLabelExternalRef, 0, 2);
            this.textBoxExternalRef.Name = "textBoxExternalRef";
            this.textBoxExternalRef.Width = 320;
            this.tableLayoutPanel.Controls.Add(this.textBoxExternalRef, 1, 2);
            this.textBoxExternalRef.TextChanged += new System.EventHandler(this.textBoxExternalRef_TextChanged);
            this.massEditionLabelOrderPaymentDate.AutoSize = true;
            this.massEditionLabelOrderPaymentDate.Name = "massEditionLabelOrderPaymentDate";
            this.tableLayoutPanel.Controls.Add(this.massEditionLabelOrderPaymentDate, 0, 3);
            this.dateTimePickerOrderPaymentDate.Name = "dateTimePickerOrderPaymentDate";
            this.dateTimePickerOrderPaymentDate.Width = 320;
            this.tableLayoutPanel.Controls.Add(this.dateTimePickerOrderPaymentDate, 1, 3);
            this.dateTimePickerOrderPaymentDate.ValueChanged += new System.EventHandler(this.dateTimePickerOrderPaymentDate_ValueChanged);
            this.massEditionLabelEncashmentDate.AutoSize = true;
            this.massEditionLabelEncashmentDate.Name = "massEditionLabelEncashmentDate";
            this.tableLayoutPanel.Controls.Add(this.massEditionLabelEncashmentDate, 0, 4);
            this.dateTimePickerEncashmentDate.Name = "dateTimePickerEncashmentDate";
            this.dateTimePickerEncashmentDate.Width = 320;
            this.tableLayoutPanel.Controls.Add(this.dateTimePickerEncashmentDate, 1, 4);
            this.dateTimePickerEncashmentDate.ValueChanged += new System.EventHandler(this.dateTimePickerEncashmentDate_ValueChanged);
            this.massEditionLabelValidityEndDate.AutoSize = true;
            this.massEditionLabelValidityEndDate.Name = "massEditionLabelValidityEndDate";
            this.tableLayoutPanel.Controls.Add(this.massEditionLabelValidityEndDate, 0, 5);
            this.dateTimePickerValidityEndDate.Name = "dateTimePickerValidityEndDate";
            this.dateTimePickerValidityEndDate.Width = 320;
            this.tableLayoutPanel.Controls.Add(this.dateTimePickerValidityEndDate, 1, 5);
            this.dateTimePickerValidityEndDate.ValueChanged += new System.EventHandler(this.dateTimePickerValidityEndDate_ValueChanged);
            this.checkBoxValidityEndDateUnknown.Name = "checkBoxValidityEndDateUnknown";
            this.checkBoxValidityEndDateUnknown.Width = 320;
            this.tableLayoutPanel.Controls.Add(this.checkBoxValidityEndDateUnknown, 1, 6);
            this.checkBoxValidityEndDateUnknown.CheckedChanged += new System.EventHandler(this.checkBoxValidityEndDateUnknown_CheckedChanged);
            this.massEditionLabelPaymentType.AutoSize = true;
            this.massEditionLabelPaymentType.Name = "massEditionLabelPaymentType";
            this.tableLayoutPanel.Controls.Add(this.massEditionLabelPaymentType, 0, 7);
            this.oneToOneRelationPaymentType.Name = "oneToOneRelationPaymentType";
            this.oneToOneRelationPaymentType.Width = 320;
            this.tableLayoutPanel.Controls.Add(this.oneToOneRelationPaymentType, 1, 7);
            this.oneToOneRelationPaymentType.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationPaymentType_SelectedObjectChanged);
            this.massEditionLabelAmount.AutoSize = true;
            this.massEditionLabelAmount.Name = "massEditionLabelAmount";
            this.tableLayoutPanel.Controls.Add(this.massEditionLabelAmount, 0, 8);
            this.numericUpDownAmount.Name = "numericUpDownAmount";
            this.numericUpDownAmount.Width = 320;
            this.tableLayoutPanel.Controls.Add(this.numericUpDownAmount, 1, 8);
            this.numericUpDownAmount.ValueChanged += new System.EventHandler(this.numericUpDownAmount_ValueChanged);
            this.comboBoxCurrency.Name = "comboBoxCurrency";
            this.comboBoxCurrency.Width = 320;
            this.tableLayoutPanel.Controls.Add(this.comboBoxCurrency, 1, 9);
            this.comboBoxCurrency.SelectedIndexChanged += new System.EventHandler(this.comboBoxCurrency_SelectedIndexChanged);
            this.massEditionLabelComment.AutoSize = true;
            this.massEditionLabelComment.Name = "massEditionLabelComment";
            this.tableLayoutPanel.Controls.Add(this.massEditionLabelComment, 0, 10);
            this.textBoxComment.Name = "textBoxComment";
            this.textBoxComment.Width = 320;
            this.tableLayoutPanel.Controls.Add(this.textBoxComment, 1, 10);
            this.textBoxComment.TextChanged += new System.EventHandler(this.textBoxComment_TextChanged);
            this.textBoxReference.ReadOnly = true;
            this.textBoxComment.Multiline = true;
            this.textBoxComment.Height = 60;
            this.checkBoxValidityEndDateUnknown.AutoSize = true;
            this.numericUpDownAmount.DecimalPlaces = 2;
            this.numericUpDownAmount.Maximum = new decimal(1000000);
            this.comboBoxCurrency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.oneToOneB2CCustomer.ButtonEditVisible = false;
            this.oneToOneRelationPaymentType.WithNullObject = true;
            this.oneToOneRelationPaymentType.ButtonBrowseVisible = false;
            this.oneToOneRelationPaymentType.ButtonEditVisible = false;
            // 
            // panelUserControl
            // 
            this.panelUserControl.Controls.Add(this.tableLayoutPanel);
            this.panelUserControl.Size = new System.Drawing.Size(520, 420);
            // 
            // PropertySheetOrderPayment
            // 
            this.Name = "PropertySheetOrderPayment";
            this.Size = new System.Drawing.Size(520, 420);
            this.panelUserControl.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}

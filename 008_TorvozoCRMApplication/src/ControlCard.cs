/*
 * Edits one card's status, contract type, contract, delivery and validity dates, block reason and
 * issuing flag in a single user control. The constructor builds the layout, loads localized label
 * texts and attaches or detaches touch-screen behaviour according to a right returned by the
 * touch-screen service. InitializeProperties must then be called with the card. It keeps an
 * untouched copy and a working copy of the card, fills the contract type, contract and block
 * reason lists from the card service, and enables controls according to card rights. It also
 * builds the status choices and sets _isInitialized last, so the date handlers only write into the
 * working copy after setup ends. Dispose detaches the touch-screen behaviour again.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.CRMServices;
using Torvozo.Internationalization;
using Torvozo.Services;
using LocalizedText = Torvozo.Internationalization.LocalizedText;
using PresentationLayerHelper = Torvozo.PresentationLayer.PresentationLayerHelper;

#endregion

namespace Torvozo.CRMApplication
{
    internal partial class ControlCard : UserControl
    {
        #region Fields

        // Localization domains for this component
        private const int _cLocalizationDomain = 14;

        // Properties
        private IWindowManager _windowManagerOwner;
        /// <summary>
        /// Login passed to every card service call made by InitializeProperties.
        /// </summary>
        private LoginView _login;
        /// <summary>
        /// Short form of the customer, built from the BasicB2CCustomer argument and passed to every
        /// GetCardRight call.
        /// </summary>
        private ShortView _b2cCustomerShortView;
        /// <summary>
        /// Card values as they were passed to InitializeProperties; a separate CardView object from
        /// both the caller's card and _currentCard.
        /// </summary>
        private CardView _initCard;
        /// <summary>
        /// Working copy of the card; the date pickers' ValueChanged handlers write their new values
        /// here once initialization is done.
        /// </summary>
        private CardView _currentCard;
        /// <summary>
        /// When true, the print box is forced on and locked, the status list offers only Valid, and
        /// the type and contract right checks are skipped.
        /// </summary>
        private bool _isCardCreation;
        /// <summary>
        /// Status the card had at initialization: Valid when BlockingReasonId is null or empty,
        /// Blocked otherwise.
        /// </summary>
        private Status _actualStatus;

        // Flag indicating if this class is fully loaded
        private bool _isInitialized;

        #endregion

        #region Designer

        /// <summary>
        /// Designer component container; Dispose disposes it only when it is not null.
        /// </summary>
        private IContainer components;
        private Panel panelValid;
        private DateTimePicker dateTimePickerValidityEndDate;
        private Label labelContract;
        private Label labelValidityEndDate;
        private Label labelDeliveryDate;
        private DateTimePicker dateTimePickerDeliveryDate;
        private Panel panelBlocked;
        private Label labelBlockDateValue;
        private Label labelBlockDate;
        private Label labelBlockReason;
        private Label labelStatus;
        private CheckBox checkBoxPrint;
        private Label labelIssuing;
        private OneToOneRelation oneToOneStatus;
        private OneToOneRelation oneToOneBlockReason;
        private OneToOneRelation oneToOneContract;
        private OneToOneRelation oneToOneContractType;
        private Label labelContractType;

        /// <summary>
        /// Lays out a status row on top, a 417x124 panel at y=30 for type, contract, dates and
        /// print, and a 417x53 panel at y=154 for block date and reason. The label texts set here
        /// are overwritten by the constructor outside design mode, and the block date value is
        /// overwritten by InitializeProperties.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ControlCard));
            panelValid = new Panel();
            oneToOneContractType = new OneToOneRelation();
            labelContractType = new Label();
            oneToOneContract = new OneToOneRelation();
            checkBoxPrint = new CheckBox();
            labelIssuing = new Label();
            dateTimePickerValidityEndDate = new DateTimePicker();
            labelContract = new Label();
            labelValidityEndDate = new Label();
            labelDeliveryDate = new Label();
            dateTimePickerDeliveryDate = new DateTimePicker();
            panelBlocked = new Panel();
            oneToOneBlockReason = new OneToOneRelation();
            labelBlockDateValue = new Label();
            labelBlockDate = new Label();
            labelBlockReason = new Label();
            labelStatus = new Label();
            oneToOneStatus = new OneToOneRelation();
            panelValid.SuspendLayout();
            panelBlocked.SuspendLayout();
            SuspendLayout();
            // 
            // panelValid
            // 
            panelValid.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            panelValid.Controls.Add(oneToOneContractType);
            panelValid.Controls.Add(labelContractType);
            panelValid.Controls.Add(oneToOneContract);
            panelValid.Controls.Add(checkBoxPrint);
            panelValid.Controls.Add(labelIssuing);
            panelValid.Controls.Add(dateTimePickerValidityEndDate);
            panelValid.Controls.Add(labelContract);
            panelValid.Controls.Add(labelValidityEndDate);
            panelValid.Controls.Add(labelDeliveryDate);
            panelValid.Controls.Add(dateTimePickerDeliveryDate);
            panelValid.Location = new Point(0, 30);
            panelValid.Name = "panelValid";
            panelValid.Size = new Size(417, 124);
            panelValid.TabIndex = 1;
            // 
            // oneToOneContractType
            // 
            oneToOneContractType.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            oneToOneContractType.ButtonBrowseImage = (Image) resources.GetObject("oneToOneContractType.ButtonBrowseImage");
            oneToOneContractType.ButtonBrowseVisible = false;
            oneToOneContractType.ButtonEditImage = (Image) resources.GetObject("oneToOneContractType.ButtonEditImage");
            oneToOneContractType.ButtonEditVisible = false;
            oneToOneContractType.Font = new Font("Tahoma", 8.25F);
            oneToOneContractType.Location = new Point(110, 0);
            oneToOneContractType.Name = "oneToOneContractType";
            oneToOneContractType.SelectedObject = null;
            oneToOneContractType.Size = new Size(304, 21);
            oneToOneContractType.TabIndex = 1;
            oneToOneContractType.WithNullObject = false;
            oneToOneContractType.SelectedObjectChanged += new EventHandler(oneToOneContractType_SelectedObjectChanged);
            // 
            // labelContractType
            // 
            labelContractType.AutoSize = true;
            labelContractType.Location = new Point(7, 4);
            labelContractType.Name = "labelContractType";
            labelContractType.Size = new Size(77, 13);
            labelContractType.TabIndex = 0;
            labelContractType.Text = "Contract Type:";
            labelContractType.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // oneToOneContract
            // 
            oneToOneContract.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            oneToOneContract.ButtonBrowseImage = (Image) resources.GetObject("oneToOneContract.ButtonBrowseImage");
            oneToOneContract.ButtonEditImage = (Image) resources.GetObject("oneToOneContract.ButtonEditImage");
            oneToOneContract.ButtonEditVisible = false;
            oneToOneContract.Font = new Font("Tahoma", 8.25F);
            oneToOneContract.Location = new Point(110, 27);
            oneToOneContract.Name = "oneToOneContract";
            oneToOneContract.SelectedObject = null;
            oneToOneContract.Size = new Size(304, 21);
            oneToOneContract.TabIndex = 3;
            oneToOneContract.WithNullObject = false;
            oneToOneContract.BrowseButtonClicked += new EventHandler(oneToOneContract_BrowseButtonClicked);
            oneToOneContract.EditButtonClicked += new EventHandler(oneToOneContract_EditButtonClicked);
            oneToOneContract.SelectedObjectChanged += new EventHandler(oneToOneContract_SelectedObjectChanged);
            // 
            // checkBoxPrint
            // 
            checkBoxPrint.AutoSize = true;
            checkBoxPrint.Location = new Point(110, 106);
            checkBoxPrint.Name = "checkBoxPrint";
            checkBoxPrint.Size = new Size(46, 17);
            checkBoxPrint.TabIndex = 9;
            checkBoxPrint.Text = "print";
            checkBoxPrint.UseVisualStyleBackColor = true;
            // 
            // labelIssuing
            // 
            labelIssuing.AutoSize = true;
            labelIssuing.Location = new Point(7, 108);
            labelIssuing.Name = "labelIssuing";
            labelIssuing.Size = new Size(43, 13);
            labelIssuing.TabIndex = 8;
            labelIssuing.Text = "Issuing:";
            labelIssuing.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // dateTimePickerValidityEndDate
            // 
            dateTimePickerValidityEndDate.Format = DateTimePickerFormat.Short;
            dateTimePickerValidityEndDate.Location = new Point(110, 80);
            dateTimePickerValidityEndDate.Name = "dateTimePickerValidityEndDate";
            dateTimePickerValidityEndDate.Size = new Size(89, 20);
            dateTimePickerValidityEndDate.TabIndex = 7;
            dateTimePickerValidityEndDate.ValueChanged += new EventHandler(dateTimePickerValidityEndDate_ValueChanged);
            // 
            // labelContract
            // 
            labelContract.AutoSize = true;
            labelContract.Location = new Point(7, 31);
            labelContract.Name = "labelContract";
            labelContract.Size = new Size(50, 13);
            labelContract.TabIndex = 2;
            labelContract.Text = "Contract:";
            labelContract.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // labelValidityEndDate
            // 
            labelValidityEndDate.AutoSize = true;
            labelValidityEndDate.Location = new Point(7, 84);
            labelValidityEndDate.Name = "labelValidityEndDate";
            labelValidityEndDate.Size = new Size(91, 13);
            labelValidityEndDate.TabIndex = 6;
            labelValidityEndDate.Text = "Validity End Date:";
            labelValidityEndDate.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // labelDeliveryDate
            // 
            labelDeliveryDate.AutoSize = true;
            labelDeliveryDate.Location = new Point(7, 58);
            labelDeliveryDate.Name = "labelDeliveryDate";
            labelDeliveryDate.Size = new Size(74, 13);
            labelDeliveryDate.TabIndex = 4;
            labelDeliveryDate.Text = "Delivery Date:";
            labelDeliveryDate.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // dateTimePickerDeliveryDate
            // 
            dateTimePickerDeliveryDate.Format = DateTimePickerFormat.Short;
            dateTimePickerDeliveryDate.Location = new Point(110, 54);
            dateTimePickerDeliveryDate.Name = "dateTimePickerDeliveryDate";
            dateTimePickerDeliveryDate.Size = new Size(89, 20);
            dateTimePickerDeliveryDate.TabIndex = 5;
            dateTimePickerDeliveryDate.ValueChanged += new EventHandler(dateTimePickerDeliveryDate_ValueChanged);
            // 
            // panelBlocked
            // 
            panelBlocked.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            panelBlocked.Controls.Add(oneToOneBlockReason);
            panelBlocked.Controls.Add(labelBlockDateValue);
            panelBlocked.Controls.Add(labelBlockDate);
            panelBlocked.Controls.Add(labelBlockReason);
            panelBlocked.Location = new Point(0, 154);
            panelBlocked.Name = "panelBlocked";
            panelBlocked.Size = new Size(417, 53);
            panelBlocked.TabIndex = 2;
            // 
            // oneToOneBlockReason
            // 
            oneToOneBlockReason.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            oneToOneBlockReason.ButtonBrowseImage = (Image) resources.GetObject("oneToOneBlockReason.ButtonBrowseImage");
            oneToOneBlockReason.ButtonBrowseVisible = false;
            oneToOneBlockReason.ButtonEditImage = (Image) resources.GetObject("oneToOneBlockReason.ButtonEditImage");
            oneToOneBlockReason.ButtonEditVisible = false;
            oneToOneBlockReason.Font = new Font("Tahoma", 8.25F);
            oneToOneBlockReason.Location = new Point(110, 23);
            oneToOneBlockReason.Name = "oneToOneBlockReason";
            oneToOneBlockReason.SelectedObject = null;
            oneToOneBlockReason.Size = new Size(304, 21);
            oneToOneBlockReason.TabIndex = 3;
            oneToOneBlockReason.WithNullObject = false;
            oneToOneBlockReason.SelectedObjectChanged += new EventHandler(oneToOneBlockReason_SelectedObjectChanged);
            // 
            // labelBlockDateValue
            // 
            labelBlockDateValue.AutoSize = true;
            labelBlockDateValue.Location = new Point(107, 3);
            labelBlockDateValue.Name = "labelBlockDateValue";
            labelBlockDateValue.Size = new Size(110, 13);
            labelBlockDateValue.TabIndex = 1;
            labelBlockDateValue.Text = "05/07/2007 12:32:56";
            labelBlockDateValue.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // labelBlockDate
            // 
            labelBlockDate.AutoSize = true;
            labelBlockDate.Location = new Point(7, 3);
            labelBlockDate.Name = "labelBlockDate";
            labelBlockDate.Size = new Size(61, 13);
            labelBlockDate.TabIndex = 0;
            labelBlockDate.Text = "Block date:";
            labelBlockDate.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // labelBlockReason
            // 
            labelBlockReason.AutoSize = true;
            labelBlockReason.Location = new Point(7, 27);
            labelBlockReason.Name = "labelBlockReason";
            labelBlockReason.Size = new Size(72, 13);
            labelBlockReason.TabIndex = 2;
            labelBlockReason.Text = "Block reason:";
            labelBlockReason.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // labelStatus
            // 
            labelStatus.AutoSize = true;
            labelStatus.Location = new Point(7, 7);
            labelStatus.Name = "labelStatus";
            labelStatus.Size = new Size(40, 13);
            labelStatus.TabIndex = 0;
            labelStatus.Text = "Status:";
            labelStatus.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // oneToOneStatus
            // 
            oneToOneStatus.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            oneToOneStatus.ButtonBrowseImage = (Image) resources.GetObject("oneToOneStatus.ButtonBrowseImage");
            oneToOneStatus.ButtonBrowseVisible = false;
            oneToOneStatus.ButtonEditImage = (Image) resources.GetObject("oneToOneStatus.ButtonEditImage");
            oneToOneStatus.ButtonEditVisible = false;
            oneToOneStatus.Font = new Font("Tahoma", 8.25F);
            oneToOneStatus.Location = new Point(110, 3);
            oneToOneStatus.Name = "oneToOneStatus";
            oneToOneStatus.SelectedObject = null;
            oneToOneStatus.Size = new Size(304, 21);
            oneToOneStatus.TabIndex = 1;
            oneToOneStatus.WithNullObject = false;
            oneToOneStatus.SelectedObjectChanged += new EventHandler(oneToOneStatus_SelectedObjectChanged);
            // 
            // ControlCard
            // 
            AutoScaleMode = AutoScaleMode.Inherit;
            Controls.Add(oneToOneStatus);
            Controls.Add(labelStatus);
            Controls.Add(panelBlocked);
            Controls.Add(panelValid);
            Name = "ControlCard";
            Size = new Size(417, 210);
            panelValid.ResumeLayout(false);
            panelValid.PerformLayout();
            panelBlocked.ResumeLayout(false);
            panelBlocked.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Builds the controls, then localizes texts and sets touch-screen behaviour; card data is
        /// only loaded later by InitializeProperties.
        /// </summary>
        public ControlCard()
        {
            InitializeComponent();

            // Localized texts are only fetched at run time, so the designer keeps the English
            // texts set in InitializeComponent.
            if (DesignMode == false)
            {
                // Set label texts
                string colon = LocalizedText.Colon;
                // Each label gets its localized message followed by the localized colon; the print
                // check box text gets no colon.
                labelStatus.Text = FindMessage(LocalizationEnum.Status) + colon;
                labelContractType.Text = FindMessage(LocalizationEnum.Type) + colon;
                labelContract.Text = FindMessage(LocalizationEnum.Contract) + colon;
                labelDeliveryDate.Text = FindMessage(LocalizationEnum.DeliveryDate) + colon;
                labelValidityEndDate.Text = FindMessage(LocalizationEnum.ValidityEndDate) + colon;
                labelBlockDate.Text = FindMessage(LocalizationEnum.BlockingDate) + colon;
                labelBlockReason.Text = FindMessage(LocalizationEnum.BlockingReason) + colon;
                labelIssuing.Text = FindMessage(LocalizationEnum.Issuing) + colon;
                checkBoxPrint.Text = FindMessage(LocalizationEnum.Print);
            }

            // A null right is treated as granted, the same convention used for every right checked
            // in this control.
            ValidationView touchScreenRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            if ((touchScreenRight == null) || (touchScreenRight.Value == true))
            {
                // Set touch screen behaviour
                oneToOneStatus.Add();
                oneToOneContractType.Add();
                oneToOneContract.Add();
                // Date pickers are registered with PresentationLayerHelper.PadDateTime, while the
                // relation controls are registered with no argument.
                dateTimePickerDeliveryDate.Add(PresentationLayerHelper.PadDateTime);
                dateTimePickerValidityEndDate.Add(PresentationLayerHelper.PadDateTime);
                oneToOneBlockReason.Add();
            }
            else
            {
                // When the right is denied, the same six controls are passed to Remove instead.
                oneToOneStatus.Remove();
                oneToOneContractType.Remove();
                oneToOneContract.Remove();
                dateTimePickerDeliveryDate.Remove();
                dateTimePickerValidityEndDate.Remove();
                oneToOneBlockReason.Remove();
            }

            // Set the default images
            oneToOneContract.ResetButtonBrowseImage();
            // Reset after InitializeComponent has assigned images from resources, so the contract
            // buttons use the default images.
            oneToOneContract.ResetButtonEditImage();
        }

        #endregion

        #region Methods

        /// <summary>
        /// Must run once before the control is used; initialCard is dereferenced, so it must not be
        /// null. Until this method reaches its last line, the date handlers ignore value changes.
        /// </summary>
        public void InitializeProperties(
            IWindowManager windowManagerOwner,
            LoginView login,
            BasicB2CCustomer b2cCustomer,
            CardView initialCard,
            bool isCardCreation)
        {
            _windowManagerOwner = windowManagerOwner;
            _login = login;
            _b2cCustomerShortView = BasicB2CCustomer.BasicB2CCustomerToShortView(b2cCustomer);
            _isCardCreation = isCardCreation;
            // Field-by-field copy into a new object, so later writes to _currentCard leave
            // _initCard and the caller's card object unchanged.
            _initCard = new CardView();
            _initCard.Id = initialCard.Id;
            _initCard.StringRepresentation = initialCard.StringRepresentation;
            _initCard.BlockingDate = initialCard.BlockingDate;
            _initCard.BlockingReasonId = initialCard.BlockingReasonId;
            _initCard.ContractId = initialCard.ContractId;
            _initCard.ContractTypeId = initialCard.ContractTypeId;
            _initCard.CreationDate = initialCard.CreationDate;
            _initCard.DeliveryDate = initialCard.DeliveryDate;
            _initCard.Favourite = initialCard.Favourite;
            _initCard.ValidityEndDate = initialCard.ValidityEndDate;

            // Second independent copy with the same values; this is the one that the edits and the
            // list lookups use.
            _currentCard = new CardView();
            _currentCard.Id = initialCard.Id;
            _currentCard.StringRepresentation = initialCard.StringRepresentation;
            _currentCard.BlockingDate = initialCard.BlockingDate;
            _currentCard.BlockingReasonId = initialCard.BlockingReasonId;
            _currentCard.ContractId = initialCard.ContractId;
            _currentCard.ContractTypeId = initialCard.ContractTypeId;
            _currentCard.CreationDate = initialCard.CreationDate;
            _currentCard.DeliveryDate = initialCard.DeliveryDate;
            _currentCard.Favourite = initialCard.Favourite;
            _currentCard.ValidityEndDate = initialCard.ValidityEndDate;

            // The block date label shows the blocked card's BlockingDate, else the current local
            // time (the date a block made now takes), formatted with the current culture.
            labelBlockDateValue.Text = (String.IsNullOrEmpty(initialCard.BlockingReasonId) ? DateTime.Now : initialCard.BlockingDate).ToString();

            // If it's a card creation, we have to set some properties
            if (_isCardCreation)
            {
                // On creation the card is always issued: the box is checked and disabled, so
                // CardHasToBeIssued returns true.
                checkBoxPrint.Checked = true;
                checkBoxPrint.Enabled = false;
            }

            // Get list of card type
            ShortView[] cardTypes = CardServiceManager.MyInstance.GetListItem(
                _login, _currentCard, CardDataListEnum.CardTypeList);
            // A null result gives an empty list and a reset default instead of an error.
            if (cardTypes != null)
            {
                List<OneToOneRelationStruct> allValues = new List<OneToOneRelationStruct>();
                foreach (ShortView shortView in cardTypes)
                {
                    allValues.Add(new OneToOneRelationStruct(shortView, shortView.StringRepresentation));
                    // Remembers the entry whose Id matches the card's ContractTypeId; with items
                    // A, B, C and ContractTypeId B the default is B's entry, and with duplicate
                    // ids the last match wins.
                    if (shortView.Id == _currentCard.ContractTypeId)
                    {
                        _defaultContractTypeToSelect = allValues[allValues.Count - 1];
                    }
                }

                // If there is not default, take the first one
                if (_defaultContractTypeToSelect.RelatedObject == null && allValues != null && allValues.Count > 0)
                {
                    // No match leaves RelatedObject null from the field initializer, so the first
                    // entry is used; an empty list leaves the default unchanged.
                    _defaultContractTypeToSelect = allValues[0];
                }

                // And fill the list with it
                oneToOneContractType.FillValuesList(allValues.ToArray());
            }
            else
            {
                oneToOneContractType.FillValuesList(new OneToOneRelationStruct[0]);
                _defaultContractTypeToSelect = new OneToOneRelationStruct();
            }

            // Check if function is enabled
            oneToOneContractType.Enabled = ((cardTypes != null) && (cardTypes.Length > 0));
            // If it's not a card creation and the drop down is enabled, check role service
            if (_isCardCreation == false && oneToOneContractType.Enabled)
            {
                ValidationView rightContractType = CardServiceManager.MyInstance.GetCardRight(
                    _login, _b2cCustomerShortView, _currentCard, CardFunctionEnum.UpdateCardTypeCardContextFunction);
                // Contract type is enabled only with a non-empty list and, for an existing card, a
                // granted or null UpdateCardTypeCardContextFunction right.
                oneToOneContractType.Enabled = (rightContractType == null || rightContractType.Value == true);
            }

            // Get list of contracts
            ShortView[] contracts = CardServiceManager.MyInstance.GetListItem(_login, _currentCard, CardDataListEnum.ContractList);
            if (contracts != null)
            {
                List<OneToOneRelationStruct> allValues = new List<OneToOneRelationStruct>();
                foreach (ShortView shortView in contracts)
                {
                    allValues.Add(new OneToOneRelationStruct(shortView, shortView.StringRepresentation));
                    if (shortView.Id == _currentCard.ContractId)
                    {
                        // Same matching rule as for contract types, using the card's ContractId.
                        _defaultContractToSelect = allValues[allValues.Count - 1];
                    }
                }

                // If there is not default, take the first one
                if (_defaultContractToSelect.RelatedObject == null && allValues != null && allValues.Count > 0)
                {
                    _defaultContractToSelect = allValues[0];
                }

                // And fill the list with it
                oneToOneContract.FillValuesList(allValues.ToArray());
            }
            else
            {
                oneToOneContract.FillValuesList(new OneToOneRelationStruct[0]);
                _defaultContractToSelect = new OneToOneRelationStruct();
            }

            // Show a contract combobox but without the buttons
            oneToOneContract.ButtonBrowseVisible = false;
            // Both buttons start hidden; the right checks below may show them again.
            oneToOneContract.ButtonEditVisible = false;

            // Check if it's possible to manage contracts
            oneToOneContract.Enabled = (contracts != null && contracts.Length > 0);
            // If it's not a card creation and that the combobox is enabled, we have to check right service
            if (_isCardCreation == false && oneToOneContract.Enabled)
            {
                ValidationView rightContract = CardServiceManager.MyInstance.GetCardRight(
                    _login, _b2cCustomerShortView, _currentCard, CardFunctionEnum.UpdateCardTypeCardContextFunction);
                // The contract combo is checked against the same UpdateCardTypeCardContextFunction
                // right used for the contract type.
                oneToOneContract.Enabled = (rightContract == null || rightContract.Value == true);
            }

            // Check if we have to show buttons to manage contract
            if (oneToOneContract.Enabled)
            {
                ValidationView rightContract = CardServiceManager.MyInstance.GetCardRight(
                    _login, _b2cCustomerShortView, _currentCard, CardFunctionEnum.LinkAContract);
                // Browse is shown only when the contract combo ended up enabled and the
                // LinkAContract right is granted or null.
                oneToOneContract.ButtonBrowseVisible = (rightContract == null || rightContract.Value == true);
            }

            // Same for edit button
            ValidationView editContractRight = CardServiceManager.MyInstance.GetCardRight(
                _login, _b2cCustomerShortView, _currentCard, CardFunctionEnum.EditContract);
            // Edit is shown only when the EditContract right is granted or null and a contract is
            // selected at this moment, whatever the enabled state.
            oneToOneContract.ButtonEditVisible =
                (editContractRight == null || editContractRight.Value == true) && oneToOneContract.SelectedObject != null;

            // Get list of block reasons
            ShortView[] blockingReasons = CardServiceManager.MyInstance.GetListItem(_login, _currentCard, CardDataListEnum.BlockingReasonList);
            if (blockingReasons != null)
            {
                List<OneToOneRelationStruct> allValues = new List<OneToOneRelationStruct>();
                foreach (ShortView shortView in blockingReasons)
                {
                    allValues.Add(new OneToOneRelationStruct(shortView, shortView.StringRepresentation));
                    if (shortView.Id == _currentCard.BlockingReasonId)
                    {
                        // Same matching rule, using the card's BlockingReasonId.
                        _defaultReasonToSelect = allValues[allValues.Count - 1];
                    }
                }

                // If there is not default, take the first one
                if (_defaultReasonToSelect.RelatedObject == null && allValues != null && allValues.Count > 0)
                {
                    _defaultReasonToSelect = allValues[0];
                }

                // And fill the list with it
                oneToOneBlockReason.FillValuesList(allValues.ToArray());
            }
            else
            {
                oneToOneBlockReason.FillValuesList(new OneToOneRelationStruct[0]);
                _defaultReasonToSelect = new OneToOneRelationStruct();
            }

            // Check if function is enabled
            oneToOneBlockReason.Enabled = (blockingReasons != null && blockingReasons.Length > 0);

            // Prepare values to be displayed in the combobox status
            OneToOneRelationStruct statusValid = new OneToOneRelationStruct(Status.Valid, FindMessage(LocalizationEnum.Valid));
            // Status entries carry the Status enum value as their related object, with localized
            // text for display.
            OneToOneRelationStruct statusBlocked = new OneToOneRelationStruct(Status.Blocked, FindMessage(LocalizationEnum.Blocked));
            List<OneToOneRelationStruct> allStatusData = new List<OneToOneRelationStruct>();

            // If it's a card creation
            if (_isCardCreation)
            {
                // The only posible value is valid
                allStatusData.Add(statusValid);
                // And the combobox is not enabled
                oneToOneStatus.Enabled = false;
            }
            // Check if it's a valid card
            else if (String.IsNullOrEmpty(_currentCard.BlockingReasonId))
            {
                // Check if it's possible to set a card to blocked status
                allStatusData.Add(statusValid);
                ValidationView rightBlock = CardServiceManager.MyInstance.GetCardRight(
                    _login, _b2cCustomerShortView, _currentCard, CardFunctionEnum.SetCardBlocked);
                // Example: for a valid card the list is [Valid], plus Blocked only when
                // SetCardBlocked is granted or null.
                if (rightBlock == null || rightBlock.Value == true)
                {
                    allStatusData.Add(statusBlocked);
                }
            }
            // It's a blocked card so we have to check what we can do with it
            else
            {
                allStatusData.Add(statusBlocked);
                // Check if it's possible to set a card to valid
                ValidationView rightBlock = CardServiceManager.MyInstance.GetCardRight(
                    _login, _b2cCustomerShortView, _currentCard, CardFunctionEnum.SetCardValid);
                // For a blocked card the list starts with Blocked; Valid is appended only when
                // SetCardValid is granted or null.
                if (rightBlock == null || rightBlock.Value == true)
                {
                    allStatusData.Add(statusValid);
                }
            }

            // Uses the same empty-reason test as the status list, so the recorded status and the
            // selected entry agree.
            _actualStatus = String.IsNullOrEmpty(_currentCard.BlockingReasonId) ? Status.Valid : Status.Blocked;

            // The list must be filled before SelectedObject is set, because the selected entry is
            // one of these same struct values.
            oneToOneStatus.FillValuesList(allStatusData.ToArray());

            // Select correct status, by example if it's a blocked card
            oneToOneStatus.SelectedObject = String.IsNullOrEmpty(_currentCard.BlockingReasonId) ? statusValid : statusBlocked;

            // Set last, so value changes raised while the lists and selections are being filled
            // are not written into _currentCard.
            _isInitialized = true;
        }

        /// <summary>
        /// Reports the print check box; on card creation it is locked to true.
        /// </summary>
        public bool CardHasToBeIssued()
        {
            return checkBoxPrint.Checked;
        }

        /// <summary>
        /// Method called when the delivery date has been changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void dateTimePickerDeliveryDate_ValueChanged(object sender, EventArgs e)
        {
            // Ignores changes made before InitializeProperties finishes, for example while the
            // designer code sets values.
            if (_isInitialized == false)
            {
                return;
            }

            // Only the working copy changes; _initCard keeps the original delivery date.
            _currentCard.DeliveryDate = dateTimePickerDeliveryDate.Value;
        }

        /// <summary>
        /// Method called when the validity end date has been changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void dateTimePickerValidityEndDate_ValueChanged(object sender, EventArgs e)
        {
            if (_isInitialized == false)
            {
                return;
            }

            // Only the working copy changes; _initCard keeps the original validity end date.
            _currentCard.ValidityEndDate = dateTimePickerValidityEndDate.Value;
        }

        /// <summary>
        /// Method called to find the window manager to use to display dialog
        /// </summary>
        /// <returns></returns>
        private IWindowManager GetWindowManagerToUse()
        {
            // Falls back to the owner given to InitializeProperties, which is null if that method
            // has not run.
            IWindowManager windowManagerToUse = _windowManagerOwner;

            // If the control is contained in a ControlCrm displayed in SecondaryWindowForm
            // We have to set the good window manager or the popup will not appear.
            Form parentForm = FindForm();

            // FindForm returns null when the control is not on a form; the type test then fails
            // and the owner is kept.
            if (parentForm is SecondaryWindowForm)
            {
                windowManagerToUse = (parentForm as SecondaryWindowForm).Manager;
            }

            return windowManagerToUse;
        }

        #endregion

        #region IDisposable Members

        /// <summary>
        /// Detaches touch-screen behaviour from the same six controls the constructor handled,
        /// whichever branch ran there.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Remove is called here even when the constructor already called Remove because
                // the right was denied.
                oneToOneStatus.Remove();
                oneToOneContractType.Remove();
                oneToOneContract.Remove();
                dateTimePickerDeliveryDate.Remove();
                dateTimePickerValidityEndDate.Remove();
                oneToOneBlockReason.Remove();

                if (components != null)
                {
                    // Disposes the designer container holding components created by
                    // InitializeComponent.
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        #endregion
        
        #region Localization

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            // The message number is the enum member's position, so reordering LocalizationEnum
            // changes which text is loaded: Status is 0 and Type is 10.
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain,
                                                             (int) localizationNumber);
        }

        /// <summary>
        /// Member order must match the message numbers in localization domain 14; add new members
        /// at the end.
        /// </summary>
        private enum LocalizationEnum
        {
            Status,
            Contract,
            DeliveryDate,
            ValidityEndDate,
            BlockingReason,
            BlockingDate,
            Issuing,
            Print,
            Blocked,
            Valid,
            Type,
        };

        /// <summary>
        /// Related object of the status entries; InitializeProperties also uses it for
        /// _actualStatus.
        /// </summary>
        private enum Status
        {
            Valid,
            Blocked,
        };

        #endregion

        /// <summary>
        /// Each default starts with a null RelatedObject; InitializeProperties tests for that null
        /// to detect that no list item matched the card.
        /// </summary>
        private OneToOneRelationStruct _defaultContractTypeToSelect = new OneToOneRelationStruct(null, string.Empty);
        private OneToOneRelationStruct _defaultContractToSelect = new OneToOneRelationStruct(null, string.Empty);
        private OneToOneRelationStruct _newDefaultContractToSelect = new OneToOneRelationStruct(null, string.Empty);
        private OneToOneRelationStruct _defaultReasonToSelect = new OneToOneRelationStruct(null, string.Empty);
    }
}

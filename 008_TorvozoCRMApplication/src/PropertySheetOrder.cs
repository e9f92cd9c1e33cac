/*
 * Builds the editing sheet for a single order. The constructor loads icons and toolbar images,
 * sets the label fonts, and stores the login, owner window manager and read-only flag, then calls
 * LoadControls. LoadControls pairs each label with its editor and maps the editors to Order
 * properties by name through reflection. It fills each lookup list from the order service, or from
 * the enum for delivery modes, and builds conformity menu items from the rejection reasons. The
 * Order property setter moves the PropertyChanged subscription to the new order, recomputes hidden
 * and disabled properties for it, and replays a change notification for every public Order
 * property so the controls refresh. LoadControls depends on _login being assigned first, because
 * every service call it makes receives the login.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;

using CrystalDecisions.CrystalReports.Engine;
using TorvoZo.Windows.Forms;
using Torvozo.Application.CustomTextBase;
using Torvozo.Internationalization;
using Torvozo.Helpers;
using Torvozo.Services;
using Torvozo.PresentationLayer;
using Torvozo.PresentationLayer.CustomText;
using Torvozo.CRMServices;
using Torvozo.Application;

using TorvoZo.Resources;
using TorvoZo.Resources.CashDeskServices;
using Torvozo.AddOnCGL;
using Torvozo.Helpers.Crystal;

namespace Torvozo.CRMApplication
{
    internal partial class PropertySheetOrder : PropertySheetControl
    {
        #region Constants

        /// <summary>
        /// Localization domain number used by FindMessage and by the fallback branch of
        /// GetDeliveryModeName, so changing it moves every text lookup in this class to another
        /// domain at once.
        /// </summary>
        private const int _cLocalizationDomain = 3;

        #endregion

        #region Message Getters

        /// <summary>
        /// Resolves a message by casting the enum member to its integer value and looking that
        /// number up in the localization file under the class domain; only the number matters, so
        /// two members sharing a value return the same text.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber) => LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);

        #endregion

        #region Fields

        private TreeViewPad _padTreeView;
        private const int _cMaxSelectedItemsInOneToOne = 30;

        /// <summary>
        /// Handed to every OrderServiceManager call; it is readonly and set only by the public
        /// constructor, so it stays null when the protected constructor is used.
        /// </summary>
        private readonly LoginView _login;
        private readonly IWindowManager _windowManagerOwner;

        /// <summary>
        /// Each conformity menu item that LoadControls creates, for both drop-downs, is recorded
        /// here, so the sheet keeps a reference to every item whose Click handler it wired.
        /// </summary>
        private List<ToolStripMenuItem> _createdToolStripMenuItem = new List<ToolStripMenuItem>();

        private bool _firstPresentation = true;
        private bool _modifyB2cCustomerIsAllowed = true;
        private bool _modifyDeliveryContactIsAllowed = true;
        private bool _modifyOperationsRight;

        private bool _conformityChangeRight;
        private bool _checkingRight;

        private bool _orderOperationsAreLoaded;

        /// <summary>
        /// Lookup caches keyed by ShortView Id, each cleared and refilled in LoadControls alongside
        /// the value list of the matching relation control.
        /// </summary>
        private Dictionary<string, OneToOneRelationStruct> _b2bCustomers = new Dictionary<string, OneToOneRelationStruct>();
        private Dictionary<string, OneToOneRelationStruct> _countries = new Dictionary<string, OneToOneRelationStruct>();
        private Dictionary<string, OneToOneRelationStruct> _locations = new Dictionary<string, OneToOneRelationStruct>();
        private Dictionary<string, OneToOneRelationStruct> _rejectionReasons = new Dictionary<string, OneToOneRelationStruct>();
        private Dictionary<string, OneToOneRelationStruct> _sources = new Dictionary<string, OneToOneRelationStruct>();
        private Dictionary<string, OneToOneRelationStruct> _conformityStatus = new Dictionary<string, OneToOneRelationStruct>();
        /// <summary>
        /// Unlike the other caches, this one is keyed by the enum member name, for example "Home",
        /// because its entries are built from OrderDeliveryModeEnum rather than fetched from the
        /// service.
        /// </summary>
        private Dictionary<string, OneToOneRelationStruct> _deliveryModes = new Dictionary<string, OneToOneRelationStruct>();

        /// <summary>
        /// Tree-node images sized in the constructor to the default text font height, except the
        /// order and ticket images, which are loaded at their resource size; all are registered in
        /// treeViewItemImageList under enum keys.
        /// </summary>
        private System.Drawing.Image _imgPackage;
        private System.Drawing.Image _imgMerchandise;
        private System.Drawing.Image _imgProduct;
        private System.Drawing.Image _imgProduced;
        private System.Drawing.Image _imgOrder;
        private System.Drawing.Image _imgTicket;
        private System.Drawing.Image _imgBlank;
        /// <summary>
        /// Status images for the four conformity buttons, each loaded at 32 by 32 in the
        /// constructor.
        /// </summary>
        private System.Drawing.Image _setConformityUncheckedImage;
        private System.Drawing.Image _setConformityCheckedImage;
        private System.Drawing.Image _setConformityInvalidImage;
        private System.Drawing.Image _setConformityBlockedImage;
        private System.Drawing.Icon _iconOrder;
        private System.Drawing.Icon _iconTicket;

        private List<TreeNode> _flatNodes = new List<TreeNode>();

        private Dictionary<string, OneToOneRelationStruct> _selectedB2CCustomers = new Dictionary<string, OneToOneRelationStruct>();
        private Dictionary<string, OneToOneRelationStruct> _selectedDeliveryContacts = new Dictionary<string, OneToOneRelationStruct>();

        private Order _order;
        private TreeNode _selectedNode;
        private const int minNodeSelectionDelay = 500;

        private String _statusPendingMessage = String.Empty;
        private String _statusClosedMessage = String.Empty;
        private String _statusArchivedMessage = String.Empty;

        private TreeNode _checkingNode;

        /// <summary>
        /// Sets of order-window properties to hide or disable; first fetched with no order in
        /// LoadControls, then fetched again for each order in the Order setter.
        /// </summary>
        private AvailableProperties4OrderWindow _hiddenProperties;
        private AvailableProperties4OrderWindow _disabledProperties;

        /// <summary>
        /// Created during field initialization, before the constructor body runs, and assigned to
        /// the three main toolbar buttons there after the designer image of buttonEditOperations
        /// has been disposed.
        /// </summary>
        private System.Drawing.Image _editOperationsImage = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.Order-Edit", 32, 32);
        private System.Drawing.Image _editB2CCustomerImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.B2CCustomer", 32, 32);
        private System.Drawing.Image _setConformityImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Edit", 32, 32);

        /// <summary>
        /// Starts as read-only; the public constructor overwrites it with its isReadOnly argument.
        /// </summary>
        private bool _isReadOnly = true;

        private double _proportionFactor;

        private DateTime lastNodeSelection = DateTime.Now;

        #endregion

        #region Controls

        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Designer-created controls; the editors among them are tied to Order properties by
        /// property name in LoadControls.
        /// </summary>
        private System.Windows.Forms.TabControl tabControl;
        private System.Windows.Forms.TabPage tabPageFeatures;
        private System.Windows.Forms.TabPage tabPageOperations;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelRegistrationDate;
        private System.Windows.Forms.GroupBox groupBoxIdentification;
        private System.Windows.Forms.GroupBox groupBoxOrderDelivery;
        private System.Windows.Forms.GroupBox groupBoxOrderStatus;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelDeliveryDate;
        private System.Windows.Forms.CheckBox checkBoxDeliveryDateUnknown;
        private System.Windows.Forms.DateTimePicker dateTimePickerDeliveryDate;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneRelationLocation;
        private System.Windows.Forms.TextBox textBoxRegistrationDate;
        private System.Windows.Forms.Panel panelGridButton;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelFeatures;
        private System.Windows.Forms.Panel panelGrid;
        private System.Windows.Forms.Label labelTaxAmountValue;
        private System.Windows.Forms.Label labelTaxAmount;
        private System.Windows.Forms.Label labelAmountWithTaxValue;
        private System.Windows.Forms.Label labelAmountWithTax;
        private System.Windows.Forms.Label labelAmountTaxFreeValue;
        private System.Windows.Forms.Label labelAmountTaxFree;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneRelationSource;
        private System.Windows.Forms.DateTimePicker dateTimePickerOrderDate;
        private System.Windows.Forms.TextBox textBoxOrderId;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelOrderDate;
        private System.Windows.Forms.TextBox textBoxExternalRef;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelOrderId;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelSource;
        private TorvoZo.Windows.Forms.MandatoryPanel mandatoryPanelB2CCustomer;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneB2CCustomer;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelExternalRef;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelB2CCustomer;
        private System.Windows.Forms.TextBox textBoxIssuingDate;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelIssuingDate;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneRelationRejectionReason;
        private System.Windows.Forms.TextBox textBoxComment;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelRejectionReason;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelComment;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelStatus;
        private System.Windows.Forms.TextBox textBoxStatus;
        private System.Windows.Forms.Panel panelAddress;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneRelationCountry;
        private System.Windows.Forms.TextBox textBoxTown;
        private System.Windows.Forms.TextBox textBoxZipCode;
        private System.Windows.Forms.TextBox textBoxAddress3;
        private System.Windows.Forms.TextBox textBoxAddress2;
        private System.Windows.Forms.TextBox textBoxAddress1;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelAddress;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelCountry;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelTown;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelZipCode;
        private System.Windows.Forms.ToolStrip toolStripProducts;
        private System.Windows.Forms.ToolStripButton buttonEditOperations;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelOrderDelivery;
        private System.Windows.Forms.Panel panelDeliveryDate;
        private System.Windows.Forms.Panel panelHomeDelivery;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelB2BCustomer;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneRelationB2BCustomer;
        private System.Windows.Forms.TextBox textBoxVoucher;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelVoucher;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelIdentification;
        private System.Windows.Forms.Panel panelIdentification1;
        private System.Windows.Forms.Panel panelIdentification2;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelOrderStatus;
        private System.Windows.Forms.Panel panelOrderStatus1;
        private System.Windows.Forms.Panel panelOrderStatus2;
        private System.Windows.Forms.Panel panelTown;
        private System.Windows.Forms.TreeView treeViewItems;
        private TorvoZo.Windows.Forms.Splitter splitterGrid;
        private System.Windows.Forms.Panel panelGridFooter;
        private System.Windows.Forms.Panel panelProductList;
        private System.Windows.Forms.Panel panelBrowser;
        private System.Windows.Forms.Panel panelBrowserBorders;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.ToolStripButton buttonEditB2CCustomer;
        private System.Windows.Forms.ToolStripButton buttonSetConformity;
        private TorvoZo.Windows.Forms.ReportViewerControl reportViewer;
        private System.Windows.Forms.ImageList treeViewItemImageList;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneRelationDeliveryMode;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelDeliveryMode;
        private System.Windows.Forms.Label LabelLocation;
        private System.Windows.Forms.Timer timerCheckingReport;
        private System.Windows.Forms.ToolStripSeparator toolStripConformitySeparator;
        private System.Windows.Forms.ToolStripButton buttonSetConformityChecked;
        private System.Windows.Forms.ToolStripButton buttonSetConformityUnChecked;
        private System.Windows.Forms.ToolStripSplitButton buttonSetConformityInvalid;
        private System.Windows.Forms.TextBox textBoxAddress4;
        private System.Windows.Forms.ToolStripSplitButton buttonSetConformityBlocked;
        private System.Windows.Forms.Panel panelDeliveryContact;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneRelationDeliveryContact;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelDeliveryContact;
        private System.Windows.Forms.DateTimePicker dateTimePickerExpiryDate;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionExpiryDate;

        #endregion

        #region Constructor

        /// <summary>
        /// Runs only InitializeComponent: no resources, messages or lookup lists are loaded, _login
        /// and _windowManagerOwner stay null, and LoadControls is never called.
        /// </summary>
        protected PropertySheetOrder()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Passes the login, the shared order service manager and the order display type to the
        /// base sheet; InitializeComponent runs first because every later step touches designer
        /// controls.
        /// </summary>
        public PropertySheetOrder(IWindowManager windowManagerOwner, LoginView login, Boolean isReadOnly, Boolean allowNavigation)
            : base(login, OrderServiceManager.MyInstance, HelperClass.OrderTypeDisplay)
        {
            InitializeComponent();

            // All six total-amount captions and values get the same bold font so they read as one
            // block.
            labelTaxAmount.Font = PresentationLayerHelper.cFont_Family10Bold;
            labelTaxAmountValue.Font = PresentationLayerHelper.cFont_Family10Bold;
            labelAmountTaxFree.Font = PresentationLayerHelper.cFont_Family10Bold;
            labelAmountTaxFreeValue.Font = PresentationLayerHelper.cFont_Family10Bold;
            labelAmountWithTax.Font = PresentationLayerHelper.cFont_Family10Bold;
            labelAmountWithTaxValue.Font = PresentationLayerHelper.cFont_Family10Bold;

            // The designer image is disposed before _editOperationsImage replaces it, since
            // assigning a new Image to a tool strip item does not dispose the previous one.
            if (buttonEditOperations.Image != null)
            {
                buttonEditOperations.Image.Dispose();
            }

            // Tree images use the default font height in pixels for both width and height; with a
            // font height of 16, the product, package, produced and merchandise bitmaps are 16 by
            // 16 and match the node text.
            var size = DefaultCustomText.Font.Height;

            _iconTicket = ResourceAccessorNew.MyInstance.GetIcon
                ("TorvoZo.Resources.Objects.Ticket");
            _iconOrder = ResourceAccessorNew.MyInstance.GetIcon
                ("TorvoZo.Resources.Objects.Order");

            _imgProduced = ResourceAccessorNew.MyInstance.GetBitmap
                ("TorvoZo.Resources.Objects.CodingUnit", size, size);
            _imgProduct = ResourceAccessorNew.MyInstance.GetBitmap
                ("TorvoZo.Resources.Objects.Product", size, size);
            _imgPackage = ResourceAccessorNew.MyInstance.GetBitmap
                ("TorvoZo.Resources.Objects.Package", size, size);
            _imgMerchandise = ResourceAccessorNew.MyInstance.GetBitmap
                ("TorvoZo.Resources.Objects.Merchandise", size, size);
            // The order and ticket bitmaps are requested without a size, so they arrive at their
            // resource size; the image list scales them to its own ImageSize when they are added.
            _imgOrder = ResourceAccessorNew.MyInstance.GetBitmap
                ("TorvoZo.Resources.Objects.Order");
            _imgTicket = ResourceAccessorNew.MyInstance.GetBitmap
                ("TorvoZo.Resources.Objects.Ticket");
            // A new Bitmap starts fully transparent, so an image under the Blank key draws nothing
            // while still taking an icon-sized slot.
            _imgBlank = new System.Drawing.Bitmap(size, size);
            _setConformityInvalidImage = ResourceAccessorNew.MyInstance.GetBitmap
                ("TorvoZo.Resources.Status.Error", 32, 32);
            _setConformityCheckedImage = ResourceAccessorNew.MyInstance.GetBitmap
                ("TorvoZo.Resources.Status.Checked", 32, 32);
            _setConformityUncheckedImage = ResourceAccessorNew.MyInstance.GetBitmap
                ("TorvoZo.Resources.Status.Unchecked", 32, 32);
            _setConformityBlockedImage = ResourceAccessorNew.MyInstance.GetBitmap
                ("TorvoZo.Resources.Status.Locked", 32, 32);

            // The three main toolbar buttons get the 32 by 32 images from the field initializers;
            // the four conformity buttons below get the status images loaded just above.
            buttonEditOperations.Image = _editOperationsImage;
            buttonEditB2CCustomer.Image = _editB2CCustomerImage;
            buttonSetConformity.Image = _setConformityImage;

            buttonSetConformityChecked.Image = _setConformityCheckedImage;
            buttonSetConformityInvalid.Image = _setConformityInvalidImage;
            buttonSetConformityUnChecked.Image = _setConformityUncheckedImage;
            buttonSetConformityBlocked.Image = _setConformityBlockedImage;

            // Both the B2C customer and delivery-contact relations show their edit button, and
            // their browse and edit images are reset before any data is loaded.
            oneToOneB2CCustomer.ButtonEditVisible = true;
            oneToOneB2CCustomer.ResetButtonBrowseImage();
            oneToOneB2CCustomer.ResetButtonEditImage();
            oneToOneRelationDeliveryContact.ButtonEditVisible = true;
            oneToOneRelationDeliveryContact.ResetButtonBrowseImage();
            oneToOneRelationDeliveryContact.ResetButtonEditImage();
            // Message loading is skipped whenever DesignMode reports true.
            if (!DesignMode)
            {
                LoadMessages();
            }
            // _login has to be stored before LoadControls, which passes it to every list,
            // hidden-property and disabled-property request.
            _login = login;
            _windowManagerOwner = windowManagerOwner;
            _isReadOnly = isReadOnly;
            AllowItemNavigation = allowNavigation;

            LoadControls();
        }

        #endregion

        #region Load Controls LoadControls()

        private void LoadControls()
        {
            // Both tab pages receive the sheet's BindingContext explicitly, so controls on either
            // page share the same binding managers as the rest of the sheet.
            this.tabPageFeatures.BindingContext = this.BindingContext;
            this.tabPageOperations.BindingContext = this.BindingContext;
            // Each call pairs a caption label with the control it describes; the comment and
            // delivery-mode pairs also pass their AvailableProperties4OrderWindow member, the same
            // enum as the hidden and disabled property sets.
            this.SetLabelControls(this.massEditionLabelOrderId, this.textBoxOrderId);
            this.SetLabelControls(this.massEditionLabelB2CCustomer, this.oneToOneB2CCustomer);
            this.SetLabelControls(this.massEditionLabelB2BCustomer, this.oneToOneRelationB2BCustomer);
            this.SetLabelControls(this.massEditionLabelVoucher, this.textBoxVoucher);
            this.SetLabelControls(this.massEditionLabelStatus, this.textBoxStatus);
            this.SetLabelControls(this.massEditionLabelRegistrationDate, this.textBoxRegistrationDate);
            this.SetLabelControls(this.massEditionLabelIssuingDate, this.textBoxIssuingDate);
            this.SetLabelControls(this.massEditionLabelOrderDate, this.dateTimePickerOrderDate);
            this.SetLabelControls(this.massEditionLabelExternalRef, this.textBoxExternalRef);
            SetLabelControls(this.massEditionLabelComment, this.textBoxComment, AvailableProperties4OrderWindow.Comment);
            this.SetLabelControls(this.massEditionLabelSource, this.oneToOneRelationSource);
            this.SetLabelControls(this.massEditionLabelRejectionReason, this.oneToOneRelationRejectionReason);
            SetLabelControls(this.massEditionLabelDeliveryMode, this.oneToOneRelationDeliveryMode, AvailableProperties4OrderWindow.DeliveryMode);
            this.SetLabelControls(this.massEditionLabelDeliveryDate, this.checkBoxDeliveryDateUnknown);

            // Each control is tied to an Order property found by name through reflection;
            // GetProperty returns null for a name Order lacks, so renaming an Order property
            // without updating the string here passes null to SetControlProperty with no compile
            // error.
            this.SetControlProperty(this.textBoxAddress1, typeof(Order).GetProperty("Address1"));
            this.SetControlProperty(this.textBoxAddress2, typeof(Order).GetProperty("Address2"));
            this.SetControlProperty(this.textBoxAddress3, typeof(Order).GetProperty("Address3"));
            this.SetControlProperty(this.oneToOneRelationB2BCustomer, typeof(Order).GetProperty("B2BCustomerId"));
            this.SetControlProperty(this.oneToOneB2CCustomer, typeof(Order).GetProperty("B2CCustomerId"));
            this.SetControlProperty(this.textBoxComment, typeof(Order).GetProperty("Comment"));
            this.SetControlProperty(this.oneToOneRelationCountry, typeof(Order).GetProperty("CountryId"));
            this.SetControlProperty(this.dateTimePickerDeliveryDate, typeof(Order).GetProperty("DeliveryDate"));
            this.SetControlProperty(this.checkBoxDeliveryDateUnknown, typeof(Order).GetProperty("DeliveryDateUnknown"));
            this.SetControlProperty(this.dateTimePickerExpiryDate, typeof(Order).GetProperty("ExpiryDate"));
            this.SetControlProperty(this.textBoxExternalRef, typeof(Order).GetProperty("ExternalReference"));
            this.SetControlProperty(this.oneToOneRelationDeliveryMode, typeof(Order).GetProperty("DeliveryMode"));
            this.SetControlProperty(this.textBoxOrderId, typeof(Order).GetProperty("InternalReference"));
            this.SetControlProperty(this.textBoxIssuingDate, typeof(Order).GetProperty("IssuingDate"));
            this.SetControlProperty(this.oneToOneRelationLocation, typeof(Order).GetProperty("LocationId"));
            this.SetControlProperty(this.dateTimePickerOrderDate, typeof(Order).GetProperty("OrderDate"));
            this.SetControlProperty(this.textBoxRegistrationDate, typeof(Order).GetProperty("RegistrationDate"));
            this.SetControlProperty(this.oneToOneRelationRejectionReason, typeof(Order).GetProperty("RejectionReasonId"));
            this.SetControlProperty(this.oneToOneRelationSource, typeof(Order).GetProperty("SourceId"));
            this.SetControlProperty(this.textBoxStatus, typeof(Order).GetProperty("Status"));
            // The total with tax is mapped to a label rather than an editor, so the sheet shows it
            // without offering a field to type into.
            this.SetControlProperty(this.labelAmountWithTaxValue, typeof(Order).GetProperty("TotalAmount"));
            this.SetControlProperty(this.textBoxTown, typeof(Order).GetProperty("Town"));
            this.SetControlProperty(this.textBoxVoucher, typeof(Order).GetProperty("Voucher"));
            this.SetControlProperty(this.textBoxZipCode, typeof(Order).GetProperty("ZipCode"));
            this.SetControlProperty(this.oneToOneRelationDeliveryContact, typeof(Order).GetProperty("DeliveryContactId"));

            List<OneToOneRelationStruct> relationValues = null;
            ShortView[] shortViews = null;

            // Each lookup follows the same steps: new list, cleared cache, one service call, then
            // one OneToOneRelationStruct per ShortView stored in both; when the service returns
            // null, the control is still filled, with an empty array.
            relationValues = new List<OneToOneRelationStruct>();
            _countries.Clear();
            shortViews = OrderServiceManager.MyInstance.GetListItem(_login, null, OrderDataListEnum.Countries);
            if (shortViews != null)
            {
                foreach (ShortView shortViewItem in shortViews)
                {
                    OneToOneRelationStruct value = new OneToOneRelationStruct(shortViewItem, shortViewItem.StringRepresentation);
                    relationValues.Add(value);
                    // Assignment through the indexer instead of Add means a repeated Id replaces
                    // the cached entry instead of throwing; with A and B both having Id 1, the
                    // cache holds B for that Id while the value list shows both.
                    _countries[shortViewItem.Id] = value;
                }
            }
            oneToOneRelationCountry.FillValuesList(relationValues.ToArray());

            relationValues = new List<OneToOneRelationStruct>();
            _locations.Clear();
            shortViews = OrderServiceManager.MyInstance.GetListItem(_login, null, OrderDataListEnum.Locations);
            if (shortViews != null)
            {
                foreach (ShortView shortViewItem in shortViews)
                {
                    OneToOneRelationStruct value = new OneToOneRelationStruct(shortViewItem, shortViewItem.StringRepresentation);
                    relationValues.Add(value);
                    _locations[shortViewItem.Id] = value;
                }
            }
            oneToOneRelationLocation.FillValuesList(relationValues.ToArray());

            relationValues = new List<OneToOneRelationStruct>();
            _rejectionReasons.Clear();
            shortViews = OrderServiceManager.MyInstance.GetListItem(_login, null, OrderDataListEnum.OrderRejectionReasons);
            if (shortViews != null)
            {
                foreach (ShortView shortViewItem in shortViews)
                {
                    OneToOneRelationStruct value = new OneToOneRelationStruct(shortViewItem, shortViewItem.StringRepresentation);
                    relationValues.Add(value);
                    _rejectionReasons[shortViewItem.Id] = value;
                    // Each rejection reason gets two menu items, one under the invalid split
                    // button and one under the blocked split button, each tagged with the
                    // ShortView so its click handler can read which reason was chosen.
                    var conformityMenuItem = new ToolStripMenuItem();
                    // Count is read before the item is added, so only an item placed in an empty
                    // drop-down is checked; with reasons A, B and C, item A is checked in both
                    // menus and B and C are not.
                    conformityMenuItem.Checked = buttonSetConformityInvalid.DropDownItems.Count == 0;
                    conformityMenuItem.Text = shortViewItem.StringRepresentation;
                    conformityMenuItem.Tag = shortViewItem;
                    buttonSetConformityInvalid.DropDownItems.Add(conformityMenuItem);
                    conformityMenuItem.Click += SetConformityInvalidWithReason_Click;
                    _createdToolStripMenuItem.Add(conformityMenuItem);
                    conformityMenuItem = new ToolStripMenuItem();
                    conformityMenuItem.Checked = buttonSetConformityBlocked.DropDownItems.Count == 0;
                    conformityMenuItem.Text = shortViewItem.StringRepresentation;
                    conformityMenuItem.Tag = shortViewItem;
                    buttonSetConformityBlocked.DropDownItems.Add(conformityMenuItem);
                    conformityMenuItem.Click += SetConformityBlockedWithReason_Click;
                    _createdToolStripMenuItem.Add(conformityMenuItem);


                }
            }
            // The rejection-reason relation receives the same reasons, in the same order, as the
            // two conformity menus.
            oneToOneRelationRejectionReason.FillValuesList(relationValues.ToArray());
            // Each split button's tooltip shows its first reason, the one checked by default; with
            // no reasons, the tooltips are left as they were.
            if (buttonSetConformityInvalid.DropDownItems.Count > 0)
            {
                buttonSetConformityInvalid.ToolTipText = buttonSetConformityInvalid.DropDownItems[0].Text;
            }

            if (buttonSetConformityBlocked.DropDownItems.Count > 0)
            {
                buttonSetConformityBlocked.ToolTipText = buttonSetConformityBlocked.DropDownItems[0].Text;
            }


            relationValues = new List<OneToOneRelationStruct>();
            _sources.Clear();
            shortViews = OrderServiceManager.MyInstance.GetListItem(_login, null, OrderDataListEnum.OrderSources);
            if (shortViews != null)
            {
                foreach (ShortView shortViewItem in shortViews)
                {
                    OneToOneRelationStruct value = new OneToOneRelationStruct(shortViewItem, shortViewItem.StringRepresentation);
                    relationValues.Add(value);
                    _sources[shortViewItem.Id] = value;
                }
            }
            oneToOneRelationSource.FillValuesList(relationValues.ToArray());

            relationValues = new List<OneToOneRelationStruct>();
            _deliveryModes.Clear();
            // Delivery modes come from the enum, not the service: each member's name serves as Id
            // and as the second ShortView argument, and its localized name as display text, in the
            // order Enum.GetValues returns, which is ascending underlying value.
            foreach (OrderDeliveryModeEnum deliveryModeEnum in Enum.GetValues(typeof(OrderDeliveryModeEnum)))
            {
                ShortView shortViewItem = new ShortView(
                    deliveryModeEnum.ToString(),
                    deliveryModeEnum.ToString(),
                    GetDeliveryModeName(deliveryModeEnum));
                OneToOneRelationStruct value = new OneToOneRelationStruct(shortViewItem, shortViewItem.StringRepresentation);
                relationValues.Add(value);
                _deliveryModes[shortViewItem.Id] = value;
            }
            oneToOneRelationDeliveryMode.FillValuesList(relationValues.ToArray());

            // Clear drops any designer images; each image is then added under the name of an
            // OperationImageKeyEnum member, so tree nodes that ask for that key string get the
            // matching picture and renaming a member changes its key.
            treeViewItemImageList.Images.Clear();
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.Blank.ToString(), _imgBlank);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.MainProduct.ToString(), _imgProduct);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.Package.ToString(), _imgPackage);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.Produced.ToString(), _imgProduced);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.Order.ToString(), _imgOrder);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.Merchandise.ToString(), _imgMerchandise);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.TicketProduct.ToString(), _imgTicket);

            // These first sets are fetched with no order; the Order setter fetches them again for
            // the order being shown, and UpdatePropertyContext runs after each fetch.
            _hiddenProperties = OrderServiceManager.MyInstance.GetHiddenProperties(_login, null);
            _disabledProperties = OrderServiceManager.MyInstance.GetDisabledProperties(_login, null);

            this.UpdatePropertyContext();
        }

        /// <summary>
        /// Maps the three known delivery modes to their localized names; any other value, including
        /// an integer cast to the enum, asks the same domain for text number -1.
        /// </summary>
        private string GetDeliveryModeName(OrderDeliveryModeEnum deliveryMode)
        {
            switch (deliveryMode)
            {
                case OrderDeliveryModeEnum.Home:
                    return FindMessage(LocalizationEnum.DeliveryModeHome);
                case OrderDeliveryModeEnum.Pickup:
                    return FindMessage(LocalizationEnum.DeliveryModePickup);
                case OrderDeliveryModeEnum.Undefined:
                    return FindMessage(LocalizationEnum.DeliveryModeUndefined);
                default:
                    return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, -1);
            }
        }

        #endregion

        #region Set / Get Properties

        /// <summary>
        /// The getter returns the field; the setter is the one place that switches which order the
        /// sheet edits and triggers a full refresh.
        /// </summary>
        private Order Order
        {
            get
            {
                return _order;
            }
            set
            {
                // Unsubscribing from the previous order first stops its later changes from
                // reaching this sheet; the step is skipped when no order was set.
                if (this.Order != null)
                {
                    this.Order.PropertyChanged -= Order_PropertyChanged;
                };

                _order = value;
                // Tag carries the same Order, so code that holds only the control can reach the
                // object being edited.
                this.Tag = this.Order;

                // Hidden and disabled sets are recomputed for the new order through its OrderView
                // conversion, and UpdatePropertyContext runs before any value is replayed, so
                // visibility and enabled state already match the order when its values appear.
                _hiddenProperties = OrderServiceManager.MyInstance.GetHiddenProperties(_login, Order.OrderToOrderView(this.Order));
                _disabledProperties = OrderServiceManager.MyInstance.GetDisabledProperties(_login, Order.OrderToOrderView(this.Order));

                UpdatePropertyContext();

                if (this.Order != null)
                {
                    // Subscription happens only after the property context has been updated, so
                    // live changes from this order are handled under its own hidden and disabled
                    // sets.
                    this.Order.PropertyChanged += Order_PropertyChanged;

                    // Raising a PropertyChanged for every public Order property sends the initial
                    // display through the same handler as live edits; an Order with 30 public
                    // properties produces 30 handler calls.
                    foreach (PropertyInfo prop in typeof(Order).GetProperties())
                    {
                        this.Order_PropertyChanged(this.Order, new PropertyChangedEventArgs(prop.Name));
                    }
                    // The mandatory-field check runs only after every property has been replayed,
                    // so it sees the new order's values; a null order skips both the replay and
                    // this check.
                    SetMandatoriesDataFilled();
                }
            }
        }

        #endregion
    }
}

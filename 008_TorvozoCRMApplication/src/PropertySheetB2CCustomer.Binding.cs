/*
 * Binds one or more B2C customers to the controls of the property sheet. BindProperties picks the
 * working object: the customer itself, or a clone of the first one for mass edition. It also
 * chooses between the generic-attribute editor and the standard feature tab, loads the hidden and
 * disabled property masks for the customer, and sets up the group link lists and the card list. In
 * standard mode, change handlers write each control's value into the working object.
 * SaveBoundObjects either stores the view held by the generic manager, or copies the enabled
 * fields onto every bound customer and saves each one. The refresh flags mark which reports or
 * lists still need loading, and saving sets the history flags again.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Helpers;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Property sheet of a B2C customer: the features (or, for a customer made by the fast group
    /// wizard, its generic attributes), its groups, its cards and its history reports.
    /// </summary>
    internal partial class PropertySheetB2CCustomer : PropertySheetControl
    {
        #region Fields
        private readonly LoginView _login;
        private readonly IWindowManager _windowManagerOwner;
        private readonly bool _isReadOnly;
        private readonly bool _calledByCashDesk;
        private BasicB2CCustomer _b2cCustomer;
        /// <summary>
        /// True when the customer carries generic attributes. In that mode every standard change
        /// handler leaves the customer alone, and saving goes through
        /// _createdGenericDisplayerControlManager.
        /// </summary>
        private bool _isGenericManagement;
        /// <summary>
        /// Created only in generic mode and null otherwise, so every read of it has to be guarded
        /// by _isGenericManagement.
        /// </summary>
        private B2CCustomerDisplayerControlManager _createdGenericDisplayerControlManager;
        private ControlGenericDisplayer _createdControlGenericDisplayer;
        /// <summary>
        /// Last image taken from a drag and drop; the customer receives a Bitmap copy of it.
        /// </summary>
        private Image _photoCaptureImage;
        private Form _parentForm;
        /// <summary>
        /// Flag masks fetched from the service for each bound customer. A part counts as hidden or
        /// disabled only when all bits of its flag are set in the mask.
        /// </summary>
        private AvailableProperties4B2CCustomerWindow _hiddenProperties;
        private AvailableProperties4B2CCustomerWindow _disabledProperties;

        /// <summary>
        /// A set refresh flag means the matching report or list still has to be loaded. All of them
        /// start set except _refreshFamily, which SaveBoundObjects sets only when the customer has
        /// a family.
        /// </summary>
        private bool _refreshCards = true;
        private bool _refreshGroups = true;
        private bool _refreshSaleHistory = true;
        private bool _refreshRideHistory = true;
        private bool _refreshOrderHistory = true;
        private bool _refreshFamily;
        private bool _refreshMilesHistory = true;
        /// <summary>
        /// While this is set, the family selection handler leaves FamilyId unchanged.
        /// </summary>
        private bool _refreshingFamilyList;
        private bool _b2cHasFamily;

        /// <summary>
        /// These lookups are keyed by ShortView id and filled by FillList, so an id stored on the
        /// customer can be mapped back to its entry in the list.
        /// </summary>
        private readonly Dictionary<string, OneToOneRelationStruct> _families = new Dictionary<string, OneToOneRelationStruct>();
        private readonly List<OneToOneRelationStruct> _familiesInList = new List<OneToOneRelationStruct>();
        private readonly OneToOneRelationStruct _familyNone = new OneToOneRelationStruct();
        private readonly Dictionary<string, OneToOneRelationStruct> _countries = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<string, OneToOneRelationStruct> _nationalities = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<string, OneToOneRelationStruct> _headings = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<string, OneToOneRelationStruct> _filiationBonds = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<string, OneToOneRelationStruct> _b2cCustomerTypes = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<string, OneToOneRelationStruct> _b2bCustomers = new Dictionary<string, OneToOneRelationStruct>();
        #endregion

        #region Constructor
        public PropertySheetB2CCustomer(IWindowManager windowManagerOwner, LoginView login, bool isReadOnly, bool allowNavigation, bool calledByCashDesk)
            : base(login, B2CCustomerServiceManager.MyInstance, HelperClass.B2CCustomerSimpleTypeDisplay)
        {
            // Must run first, because every line below uses the designer controls it creates.
            InitializeComponent();
            _login = login;
            _windowManagerOwner = windowManagerOwner;
            _isReadOnly = isReadOnly;
            _calledByCashDesk = calledByCashDesk;
            AllowItemNavigation = allowNavigation;
            // The "use card" button hands a card to the cash desk, so only the cash desk shows it.
            cmdSelect.Visible = calledByCashDesk;
            buttonSend.Enabled = false;

            // The lookup lists are loaded once, before any customer is bound, and each entry is
            // also indexed by id in the matching dictionary.
            FillList(oneToOneRelationCountry, _countries, OrderServiceManager.MyInstance.GetListItem(login, null, OrderDataListEnum.Countries));
            FillList(oneToOneRelationNationality, _nationalities, B2CCustomerServiceManager.MyInstance.GetListItem(login, "Nationalities"));
            FillList(oneToOneRelationHeading, _headings, B2CCustomerServiceManager.MyInstance.GetListItem(login, "Headings"));
            FillList(oneToOneRelationFiliationBond, _filiationBonds, B2CCustomerServiceManager.MyInstance.GetListItem(login, "FiliationBonds"));
            FillList(oneToOneRelationB2CCustomerType, _b2cCustomerTypes, B2CCustomerServiceManager.MyInstance.GetListItem(login, "B2CCustomerTypes"));
            FillList(oneToOneRelationB2BCustomer, _b2bCustomers, B2CCustomerServiceManager.MyInstance.GetB2BCustomers());

            // Pairs each mass-edition label with the control it governs. SaveBoundObjects later
            // copies a field to the other customers only when that control is enabled.
            SetLabelControls(massEditionLabelName, textBoxName);
            SetLabelControls(massEditionLabelFirstName, textBoxFirstName);
            SetLabelControls(massEditionLabelBirthDate, dateTimePickerBirthDate);
            SetLabelControls(massEditionLabelNationality, oneToOneRelationNationality);
            SetLabelControls(massEditionLabelKind, panelKind);
            SetLabelControls(massEditionLabelHeading, oneToOneRelationHeading);
            SetLabelControls(massEditionLabelPhone, textBoxPhone);
            SetLabelControls(massEditionLabelMobilePhone, textBoxMobilePhone);
            SetLabelControls(massEditionLabelFax, textBoxFax);
            SetLabelControls(massEditionLabelEMail, textBoxEMail);
            SetLabelControls(massEditionLabelMailingAllowed, panelMailing);
            SetLabelControls(massEditionLabelB2BCustomer, oneToOneRelationB2BCustomer);
            SetLabelControls(massEditionLabelB2CType, oneToOneRelationB2CCustomerType);
            SetLabelControls(massEditionLabelInternalRef, textBoxInternalRef);
            SetLabelControls(massEditionLabelExternalRef, textBoxExternalRef);
            SetLabelControls(massEditionLabelComment, textBoxComment);
            SetLabelControls(massEditionLabelAddress, panelAddress);
            SetLabelControls(massEditionLabelZipCode, textBoxZipCode);
            SetLabelControls(massEditionLabelTown, textBoxTown);
            SetLabelControls(massEditionLabelCountry, oneToOneRelationCountry);
            SetLabelControls(massEditionLabelFamily, oneToOneRelationFamily);
            SetLabelControls(massEditionLabelStatus, checkBoxFamilyHead);
            SetLabelControls(massEditionLabelFiliationBond, oneToOneRelationFiliationBond);

            // Only the general context is given here; the customer-specific context follows in
            // BindProperties once a customer is bound.
            oneToNRelationB2CCustomerLinksParents.InitializeGeneralContextOfUsing(login, windowManagerOwner);
            oneToNRelationB2CCustomerLinksChildren.InitializeGeneralContextOfUsing(login, windowManagerOwner);
        }
        #endregion

        #region Properties
        /// <summary>
        /// The customer that the controls edit; setting it shows its values and follows its
        /// changes.
        /// </summary>
        internal BasicB2CCustomer B2CCustomer
        {
            get { return _b2cCustomer; }
            private set
            {
                // The handler is moved from the old customer to the new one, so only changes of
                // the customer being edited reach B2CCustomer_PropertyChanged.
                if (_b2cCustomer != null)
                {
                    _b2cCustomer.PropertyChanged -= new PropertyChangedEventHandler(B2CCustomer_PropertyChanged);
                }
                _b2cCustomer = value;
                if (_b2cCustomer != null)
                {
                    _b2cCustomer.PropertyChanged += new PropertyChangedEventHandler(B2CCustomer_PropertyChanged);
                }
            }
        }

        public override bool IsReadOnly
        {
            get { return _isReadOnly; }
        }

        public override bool ShowAsModalDialog
        {
            get { return true; }
        }
        #endregion

        #region PropertySheetControl
        protected override void BindProperties()
        {
            // When the working object is already a customer, the method returns at once, so tabs
            // are not removed twice and subscriptions are not repeated.
            if (WorkingObject != null && WorkingObject is BasicB2CCustomer)
            {
                return;
            }
            // With one bound customer, that customer is edited directly. With several, a clone of
            // the first is edited, and the real customers change only when SaveBoundObjects copies
            // fields onto them. For example, three selected customers give a clone, and saving
            // copies the enabled fields to all three.
            WorkingObject = (boundObjects.Count == 1) ? (IStorableObject)boundObjects[0] : (IStorableObject)((BasicB2CCustomer)boundObjects[0]).Clone();
            B2CCustomer = (BasicB2CCustomer)WorkingObject;

            // A customer carrying generic attributes (made by the fast group wizard) is edited
            // through them instead of the standard features.
            _isGenericManagement = (B2CCustomer.GenericAttributeTypes != null) && (B2CCustomer.GenericAttributeTypes.Count > 0);
            if (_isGenericManagement)
            {
                // The generic manager works on a view built from the customer at bind time.
                _createdGenericDisplayerControlManager = new B2CCustomerDisplayerControlManager(_windowManagerOwner, _login, BasicB2CCustomer.BasicB2CCustomerToB2CCustomerView(B2CCustomer));
                // Only one of the two feature tabs stays in the tab control.
                tabControl.TabPages.Remove(tabPageFeatures);
            }
            else
            {
                tabControl.TabPages.Remove(tabPageGenericFeatures);
            }
            LoadMessages();

            B2CCustomerView view = BasicB2CCustomer.BasicB2CCustomerToB2CCustomerView(B2CCustomer);
            // The masks depend on the customer, so they are fetched here rather than in the
            // constructor.
            _hiddenProperties = B2CCustomerServiceManager.MyInstance.GetHiddenProperties(_login, view);
            _disabledProperties = B2CCustomerServiceManager.MyInstance.GetDisabledProperties(_login, view);

            oneToNRelationB2CCustomerLinksParents.InitializeSpecificContextOfUsing(B2CCustomer, OneToNRelationB2CCustomerLinks.ManagedLinkTypeEnum.Parents, false, _isReadOnly);
            oneToNRelationB2CCustomerLinksChildren.InitializeSpecificContextOfUsing(B2CCustomer, OneToNRelationB2CCustomerLinks.ManagedLinkTypeEnum.Children, false, _isReadOnly);
            oneToNRelationCards.InitializeContextOfUsing(_login, _windowManagerOwner, B2CCustomer);

            ValidationView touchScreenRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            // A null right counts as granted, so the pads are also attached when the touch-screen
            // service gives no answer.
            if (touchScreenRight == null || touchScreenRight.Value)
            {
                foreach (Control control in new Control[] { textBoxName, textBoxFirstName, textBoxPhone, textBoxMobilePhone, textBoxFax, textBoxEMail, textBoxComment, textBoxAddress1, textBoxAddress2, textBoxAddress3, textBoxAddress4, textBoxZipCode, textBoxTown, textBoxExternalRef, textBoxInternalRef })
                {
                    // Attaches the on-screen keyboard pad to each listed text box.
                    control.Add(PresentationLayerHelper.PadKeyboard);
                }
                dateTimePickerBirthDate.Add(PresentationLayerHelper.PadDateTime);
                oneToNRelationCards.UseTouchScreenExtension = true;
            }

            // Calls the customer change handler with AllProperties so the controls show the
            // customer's current values before the context and the mandatory check below are
            // applied.
            B2CCustomer_PropertyChanged(B2CCustomer, new PropertyChangedEventArgs("AllProperties"));
            UpdatePropertyContext();
            // In generic mode the generic manager decides whether the mandatory data is filled,
            // and it exists only in that mode; otherwise CheckMandatoryFields decides.
            UpdateMandatoryDataFilled(_isGenericManagement ? _createdGenericDisplayerControlManager.IsMandatoryDataFilled : CheckMandatoryFields());
            // A read-only sheet still shows its values but disables the whole edit panel.
            panelUserControl.Enabled = !_isReadOnly;
        }

        public override void SaveBoundObjects()
        {
            // With nothing bound yet, there is nothing to save.
            if (B2CCustomer == null)
            {
                return;
            }
            if (_isGenericManagement)
            {
                // Generic mode saves only the view handed out by the generic manager; a null view
                // saves nothing.
                B2CCustomerView toSave = _createdGenericDisplayerControlManager.B2CCustomerToSave;
                if (toSave != null)
                {
                    HelperClass.ShowValidationViewMessage(_windowManagerOwner, B2CCustomerServiceManager.MyInstance.UpdateObject(_login, toSave));
                    // After the update, the customer is retrieved again and marked as saved.
                    B2CCustomer.Retrieve();
                    B2CCustomer.SetSaved();
                }
                return;
            }
            // In single edition the only bound customer is the working object itself, so it is
            // saved without copying. In mass edition the clone matches none of the bound
            // customers, so each one receives the enabled fields and is saved, while the clone
            // itself is never saved.
            foreach (BasicB2CCustomer b2cCustomer in boundObjects)
            {
                if (b2cCustomer != B2CCustomer)
                {
                    // Mass edition: only the fields whose label is checked are taken over.
                    if (textBoxName.Enabled) b2cCustomer.LastName = B2CCustomer.LastName;
                    if (textBoxFirstName.Enabled) b2cCustomer.FirstName = B2CCustomer.FirstName;
                    if (dateTimePickerBirthDate.Enabled) b2cCustomer.BirthDate = B2CCustomer.BirthDate;
                    if (oneToOneRelationNationality.Enabled) b2cCustomer.NationalityId = B2CCustomer.NationalityId;
                    if (panelKind.Enabled) b2cCustomer.Kind = B2CCustomer.Kind;
                    if (oneToOneRelationHeading.Enabled) b2cCustomer.HeadingId = B2CCustomer.HeadingId;
                    if (textBoxPhone.Enabled) b2cCustomer.PhoneNumber = B2CCustomer.PhoneNumber;
                    if (textBoxMobilePhone.Enabled) b2cCustomer.MobilePhoneNumber = B2CCustomer.MobilePhoneNumber;
                    if (textBoxFax.Enabled) b2cCustomer.FaxNumber = B2CCustomer.FaxNumber;
                    if (textBoxEMail.Enabled) b2cCustomer.EMail = B2CCustomer.EMail;
                    // One mass-edition label covers all three mailing flags, so they are copied
                    // together.
                    if (panelMailing.Enabled)
                    {
                        b2cCustomer.MailingAllowed = B2CCustomer.MailingAllowed;
                        b2cCustomer.CommercialMailingAllowed = B2CCustomer.CommercialMailingAllowed;
                        b2cCustomer.ThirdPartMailingAllowed = B2CCustomer.ThirdPartMailingAllowed;
                    }
                    if (oneToOneRelationB2BCustomer.Enabled) b2cCustomer.B2BCustomerId = B2CCustomer.B2BCustomerId;
                    if (oneToOneRelationB2CCustomerType.Enabled) b2cCustomer.B2CCustomerTypeId = B2CCustomer.B2CCustomerTypeId;
                    if (textBoxExternalRef.Enabled) b2cCustomer.ExternalReference = B2CCustomer.ExternalReference;
                    if (textBoxComment.Enabled) b2cCustomer.Comment = B2CCustomer.Comment;
                    // The address panel likewise carries the four address lines and the
                    // bad-address flag as one unit; zip code and town have their own labels.
                    if (panelAddress.Enabled)
                    {
                        b2cCustomer.Address1 = B2CCustomer.Address1;
                        b2cCustomer.Address2 = B2CCustomer.Address2;
                        b2cCustomer.Address3 = B2CCustomer.Address3;
                        b2cCustomer.Address4 = B2CCustomer.Address4;
                        b2cCustomer.BadAddress = B2CCustomer.BadAddress;
                    }
                    if (textBoxZipCode.Enabled) b2cCustomer.ZipCode = B2CCustomer.ZipCode;
                    if (textBoxTown.Enabled) b2cCustomer.Town = B2CCustomer.Town;
                    if (oneToOneRelationCountry.Enabled) b2cCustomer.CountryId = B2CCustomer.CountryId;
                    if (oneToOneRelationFamily.Enabled) b2cCustomer.FamilyId = B2CCustomer.FamilyId;
                    if (checkBoxFamilyHead.Enabled) b2cCustomer.FamilyHead = B2CCustomer.FamilyHead;
                    if (oneToOneRelationFiliationBond.Enabled) b2cCustomer.FiliationBondId = B2CCustomer.FiliationBondId;
                }
                b2cCustomer.Save();
            }
            // After saving, the four history reports are marked for reloading, and the family
            // report only when the customer has a family; cards and groups keep their flags.
            _refreshSaleHistory = _refreshRideHistory = _refreshOrderHistory = _refreshMilesHistory = true;
            _refreshFamily = _b2cHasFamily;
        }
        #endregion

        #region Methods
        /// <summary>
        /// The text of a LocalizationEnum member: the framework text that its attribute names.
        /// </summary>
        private string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(localizationNumber);
        }

        /// <summary>
        /// Clears and refills the id index, then gives the relation control the same entries in the
        /// order the service returned them. A null array gives an empty list. With a duplicate id,
        /// both entries appear in the list but the dictionary keeps the last one.
        /// </summary>
        private static void FillList(OneToOneRelation relation, Dictionary<string, OneToOneRelationStruct> values, ShortView[] shortViews)
        {
            values.Clear();
            List<OneToOneRelationStruct> list = new List<OneToOneRelationStruct>();
            foreach (ShortView shortView in shortViews ?? new ShortView[0])
            {
                OneToOneRelationStruct value = new OneToOneRelationStruct(shortView, shortView.StringRepresentation);
                list.Add(value);
                values[shortView.Id] = value;
            }
            // The relation controls are set up the same way for every lookup list, with their
            // browse and edit buttons hidden.
            relation.WithNullObject = true;
            relation.ButtonBrowseVisible = false;
            relation.ButtonEditVisible = false;
            relation.FillValuesList(list.ToArray());
        }

        /// <summary>
        /// Returns null when nothing is selected or the selected entry carries no ShortView, so
        /// clearing a relation also clears the customer's id.
        /// </summary>
        private static string GetSelectedId(OneToOneRelation relation)
        {
            OneToOneRelationStruct selected = relation.SelectedObject as OneToOneRelationStruct;
            ShortView view = (selected == null) ? null : selected.RelatedObject as ShortView;
            return (view == null) ? null : view.Id;
        }

        /// <summary>A part of the sheet is shown unless the service hides it for the customer.</summary>
        private bool IsVisibleControl(AvailableProperties4B2CCustomerWindow property)
        {
            // Example: with a mask holding Cards and Groups, Cards is hidden. A flag value of
            // several bits is hidden only when every one of its bits is in the mask.
            return (_hiddenProperties & property) != property;
        }

        private bool IsEnabledControl(AvailableProperties4B2CCustomerWindow property)
        {
            // A read-only sheet disables every part, whatever the mask says.
            return !_isReadOnly && (_disabledProperties & property) != property;
        }

        /// <summary>Shows the tabs and lists that the customer has, enabled as the rights allow.</summary>
        private void UpdatePropertyContext()
        {
            // The parents list needs its own flag and Groups to be visible, and the children list
            // needs its flag and GroupsOfGroup; the groups tab shows when either list does.
            bool parents = IsVisibleControl(AvailableProperties4B2CCustomerWindow.ListOfParents) && IsVisibleControl(AvailableProperties4B2CCustomerWindow.Groups);
            bool children = IsVisibleControl(AvailableProperties4B2CCustomerWindow.ListOfChilds) && IsVisibleControl(AvailableProperties4B2CCustomerWindow.GroupsOfGroup);
            labelGroupParents.Visible = oneToNRelationB2CCustomerLinksParents.Visible = parents;
            labelGroupChildren.Visible = oneToNRelationB2CCustomerLinksChildren.Visible = children;
            ShowTab(tabPageGroups, parents || children);
            ShowTab(tabPageCards, IsVisibleControl(AvailableProperties4B2CCustomerWindow.Cards));
            // The family tab follows _b2cHasFamily, not a mask.
            ShowTab(tabPageFamily, _b2cHasFamily);
            oneToNRelationCards.Enabled = IsEnabledControl(AvailableProperties4B2CCustomerWindow.Cards);
            radioButtonOneCard.Enabled = radioButtonSeveralCards.Enabled = IsEnabledControl(AvailableProperties4B2CCustomerWindow.Cards);
            // These two controls are enabled only when the customer has a family, regardless of
            // the disabled mask. In mass edition this also decides whether SaveBoundObjects copies
            // them.
            oneToOneRelationFiliationBond.Enabled = _b2cHasFamily;
            checkBoxFamilyHead.Enabled = _b2cHasFamily;
        }

        private void ShowTab(TabPage page, bool visible)
        {
            // Adding only when the page is absent and removing only when it is present makes
            // repeated calls harmless. A page that is added back goes to the end of the tab row.
            if (visible && !tabControl.TabPages.Contains(page))
            {
                tabControl.TabPages.Add(page);
            }
            else if (!visible && tabControl.TabPages.Contains(page))
            {
                tabControl.TabPages.Remove(page);
            }
        }
        #endregion

        #region Event handlers
        private void PropertySheetB2CCustomer_ParentChanged(object sender, EventArgs e)
        {
            // The closing handler moves from the old form to the new one, so it is attached at
            // most once.
            if (_parentForm != null)
            {
                _parentForm.FormClosing -= new FormClosingEventHandler(ParentForm_FormClosing);
            }
            _parentForm = FindForm();
            if (_parentForm != null)
            {
                _parentForm.FormClosing += new FormClosingEventHandler(ParentForm_FormClosing);
            }
        }

        /// <summary>The report viewers are emptied when the window closes.</summary>
        private void ParentForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            foreach (ReportViewerControl viewer in new[] { controlReportViewerSaleHistory, controlReportViewerRideHistory, controlReportViewerOrderHistory, controlReportViewerFamily, controlReportViewerMilesHistory })
            {
                // All five viewers are cleared, whether or not their report was ever loaded.
                viewer.ReportDocument = null;
            }
        }

        private void oneToNRelationCards_AddClicked(object sender, EventArgs e)
        {
            if (B2CCustomer == null)
            {
                return;
            }
            // The card belongs to a stored customer, so the customer is saved first.
            if (B2CCustomer.IsObjectCreating || B2CCustomer.IsSaveRequired)
            {
                // In mass edition this saves every bound customer with the enabled fields, not
                // only the one shown.
                SaveBoundObjects();
            }
            oneToNRelationCards.AddCard();
        }

        private void oneToNRelationCards_DeleteClicked(object sender, EventArgs e)
        {
            oneToNRelationCards.DeleteSelectedCard();
        }

        /// <summary>
        /// Only the One button is read; when it is unchecked, the customer may hold several cards.
        /// The card list's add rule reads this value.
        /// </summary>
        private void radioButtonOneCard_CheckedChanged(object sender, EventArgs e)
        {
            // In generic mode these standard handlers never write, so the generic manager stays
            // the only writer.
            if (B2CCustomer != null && !_isGenericManagement)
            {
                B2CCustomer.CardsQuantityAllowed = radioButtonOneCard.Checked ? CardQuantityEnum.One : CardQuantityEnum.Several;
            }
        }

        private void checkBoxFamilyHead_CheckedChanged(object sender, EventArgs e)
        {
            if (B2CCustomer != null && !_isGenericManagement)
            {
                B2CCustomer.FamilyHead = checkBoxFamilyHead.Checked;
            }
        }

        private void textBoxExternalRef_TextChanged(object sender, EventArgs e)
        {
            if (B2CCustomer != null && !_isGenericManagement)
            {
                B2CCustomer.ExternalReference = textBoxExternalRef.Text;
            }
        }

        private void oneToOneRelationB2BCustomer_SelectedObjectChanged(object sender, EventArgs e)
        {
            // A cleared selection sets the id to null.
            if (B2CCustomer != null && !_isGenericManagement) B2CCustomer.B2BCustomerId = GetSelectedId(oneToOneRelationB2BCustomer);
        }

        private void oneToOneRelationB2CCustomerType_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (B2CCustomer != null && !_isGenericManagement) B2CCustomer.B2CCustomerTypeId = GetSelectedId(oneToOneRelationB2CCustomerType);
        }

        private void oneToOneRelationCountry_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (B2CCustomer != null && !_isGenericManagement) B2CCustomer.CountryId = GetSelectedId(oneToOneRelationCountry);
        }

        private void oneToOneRelationHeading_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (B2CCustomer != null && !_isGenericManagement) B2CCustomer.HeadingId = GetSelectedId(oneToOneRelationHeading);
        }

        private void oneToOneRelationNationality_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (B2CCustomer != null && !_isGenericManagement) B2CCustomer.NationalityId = GetSelectedId(oneToOneRelationNationality);
        }

        private void oneToOneRelationFiliationBond_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (B2CCustomer != null && !_isGenericManagement) B2CCustomer.FiliationBondId = GetSelectedId(oneToOneRelationFiliationBond);
        }

        private void oneToOneRelationFamily_SelectedObjectChanged(object sender, EventArgs e)
        {
            // Skipped while the family list is being refilled, so the refill cannot overwrite the
            // customer's family.
            if (B2CCustomer != null && !_isGenericManagement && !_refreshingFamilyList)
            {
                B2CCustomer.FamilyId = GetSelectedId(oneToOneRelationFamily);
            }
        }

        /// <summary>
        /// Chooses the customer's family among the families; the first entry makes a new family
        /// named after the customer, whose sheet opens.
        /// </summary>
        private void oneToOneRelationFamily_BrowseButtonClicked(object sender, EventArgs e)
        {
            if (B2CCustomer == null)
            {
                return;
            }
            List<object> families = new List<object>();
            // The first entry, with an empty id, stands for a new family; it is recognised below
            // by reference, not by its id.
            ListItemView newFamily = new ListItemView(string.Empty, "+ " + FindMessage(LocalizationEnum.Family));
            families.Add(newFamily);
            // Passing null fetches all family ids, then one short view is requested per id.
            foreach (string id in FamilyServiceManager.MyInstance.GetObjectIds(_login, null))
            {
                families.Add(FamilyServiceManager.MyInstance.GetShortView(_login, id));
            }
            using (ListWindowManager familyChoice = new ListWindowManager(HelperClass.FamilyTypeDisplay, families.ToArray()))
            {
                PresentationLayerHelper.OnSecondaryWindowRequired(FindForm(), new SecondaryWindowEventArgs(familyChoice));
                // Cancelling, or closing without a selection, changes nothing.
                if (familyChoice.DialogResult != DialogResult.OK || familyChoice.SelectedObject == null)
                {
                    return;
                }
                if (familyChoice.SelectedObject == newFamily)
                {
                    // The new family is named after the customer's last name.
                    FamilyView family = FamilyServiceManager.MyInstance.CreateNewFamily(_login, B2CCustomer.LastName);
                    if (family == null)
                    {
                        // When no family was created, the result of the create right is shown
                        // instead.
                        HelperClass.ShowValidationViewMessage(_windowManagerOwner, FamilyServiceManager.MyInstance.GetObjectPadRight(_login, ObjectPadFunctionEnum.Create));
                        return;
                    }
                    using (FamilyPropertySheetWindowManager familyWindow = new FamilyPropertySheetWindowManager(_login, family, false))
                    {
                        // The new family's sheet opens before the customer is linked to the
                        // family.
                        PresentationLayerHelper.OnSecondaryWindowRequired(FindForm(), new SecondaryWindowEventArgs(familyWindow, null));
                    }
                    B2CCustomer.FamilyId = family.Id;
                }
                else
                {
                    // Every other entry is a ShortView from the family service.
                    B2CCustomer.FamilyId = ((ShortView)familyChoice.SelectedObject).Id;
                }
            }
        }

        private void oneToOneRelationFamily_EditButtonClicked(object sender, EventArgs e)
        {
            if (B2CCustomer == null || string.IsNullOrEmpty(B2CCustomer.FamilyId))
            {
                return;
            }
            // The family sheet opens read-only when this sheet is read-only.
            using (FamilyPropertySheetWindowManager familyWindow = new FamilyPropertySheetWindowManager(_login, B2CCustomer.FamilyId, _isReadOnly))
            {
                PresentationLayerHelper.OnSecondaryWindowRequired(FindForm(), new SecondaryWindowEventArgs(familyWindow, null));
            }
            // The family may have been changed in its sheet, so its report is marked for reloading
            // and the change handler runs as if FamilyId had changed.
            _refreshFamily = true;
            B2CCustomer_PropertyChanged(B2CCustomer, new PropertyChangedEventArgs("FamilyId"));
        }

        /// <summary>Writes a mail to the customer in the cash desk's mail folder.</summary>
        private void buttonSend_Click(object sender, EventArgs e)
        {
            EMailConfigurationView configuration = EMailServiceManager.MyInstance.GetEMailConfiguration();
            ValidationView validation = Torvozo.Application.HelperClass.ValidateEMailConfiguration(configuration);
            // A file is written only when the configuration validates and the text box holds a
            // mail address.
            if (validation.Value && EMailHelper.IsEmailAddress(textBoxEMail.Text))
            {
                string folder = System.IO.Path.Combine(ServerData.RuntimeFolder, "out");
                System.IO.Directory.CreateDirectory(folder);
                // The headers-only file goes into an out folder under the runtime folder and is
                // named after the current local time to the second. The subject is the customer's
                // string form, and the body is empty.
                System.IO.File.WriteAllText(System.IO.Path.Combine(folder, "mail-" + DateTime.Now.ToString("yyyyMMdd-HHmmss") + ".eml"),
                    "From: " + configuration.Sender + "\r\nTo: " + textBoxEMail.Text + "\r\nSubject: " + B2CCustomer + "\r\n\r\n");
            }
            // The configuration's validation is always shown; an invalid address alone writes
            // nothing and shows only this validation.
            HelperClass.ShowValidationViewMessage(_windowManagerOwner, validation);
        }

        private void panelPhoto_DragDrop(object sender, DragEventArgs e)
        {
            // Photos are accepted only for customers edited through the standard features.
            if (B2CCustomer == null || _isGenericManagement)
            {
                return;
            }
            // Bitmap data takes precedence over dropped files, and of several dropped files only
            // the first is loaded.
            if (e.Data.GetDataPresent(DataFormats.Bitmap))
            {
                _photoCaptureImage = (Image)e.Data.GetData(DataFormats.Bitmap);
            }
            else if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                string[] files = (string[])e.Data.GetData(DataFormats.FileDrop);
                _photoCaptureImage = (files.Length > 0) ? Image.FromFile(files[0]) : null;
            }
            if (_photoCaptureImage != null)
            {
                // The customer receives a new Bitmap copy rather than the dropped or loaded image
                // itself.
                B2CCustomer.Photo = new Bitmap(_photoCaptureImage);
            }
        }
        #endregion
    }
}

/*
 * Shows and edits the parent or child links of one B2C customer as a single-column list, with add,
 * open and delete buttons from the base one-to-N relation control. The host first calls
 * InitializeGeneralContextOfUsing to pass the login and window manager, then
 * InitializeSpecificContextOfUsing to pass the customer and link direction. UpdateListViewItems
 * fetches the linked customers from the link service, refills the list sorted by label, and
 * recomputes the button rights through UpdateActions. Each action goes through a Clicking/Clicked
 * handler pair: Clicking saves the edited customer, checks rights or asks for confirmation, and
 * can cancel; Clicked calls the link service and reloads the list. The selection mirror
 * _selectedLinkedB2CCustomers is shared by the rights computation and the open and delete
 * handlers, while _creationMode and _createdContact carry the add choice from AddClicking to
 * AddClicked.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Resources;
using System.Drawing;
namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Relies on the base control for listViewSelection, the Add/Open/Delete event pairs and the
    /// AllowAdd/AllowOpen/AllowDelete flags that this class drives.
    /// </summary>
    internal class OneToNRelationB2CCustomerLinks : TorvoZo.Windows.Forms.OneToNRelation
    {
        #region Enum types

        /// <summary>
        /// Selects whether the control lists and edits the parents or the children of the source
        /// customer; every service call and message choice branches on it.
        /// </summary>
        internal enum ManagedLinkTypeEnum
        {
            Parents = 0,
            Children = 1
        };

        /// <summary>
        /// Each value is a message number within domain _cLocalizationDomain, passed as Int32 by
        /// FindMessage, so values must stay matched to the entries in the message store.
        /// </summary>
        private enum LocalizationEnum
        {
            ColumnName = 0,
            ConfirmDeleteOneChild = 1,
            ConfirmDeleteSeveralChildren = 2,
            ConfirmDeleteOneParent = 3,
            ConfirmDeleteSeveralParents = 4,
            ParentAddFast = 5,
            ParentAddWithEdition = 6,
            ParentAddFromSearch = 7,
            ParentAddTitle = 8,
            ParentAddDefinitionText = 9
        }

        /// <summary>
        /// None means the user closed the mode chooser without a choice, which cancels the add.
        /// </summary>
        private enum CreationModeEnum
        {
            None = 0,
            AddFast,
            AddWithEdition,
            AddFromObjectPad
        }

        #endregion

        #region Constants

        /// <summary>
        /// Localization domain sent with every message number in FindMessage.
        /// </summary>
        private const Int32 _cLocalizationDomain = 2;

        #endregion

        #region Private variables

        /// <summary>
        /// Passed to every service call; set by InitializeGeneralContextOfUsing.
        /// </summary>
        private Torvozo.Services.LoginView _login;
        /// <summary>
        /// Fallback window manager for message boxes when the hosting form is not a secondary
        /// window, see GetWindowManagerToUse.
        /// </summary>
        private TorvoZo.Windows.Forms.IWindowManager _windowManagerOwner;
        /// <summary>
        /// Customer whose links are shown; converted to a ShortView before each service call, and a
        /// null conversion stops loading and adding.
        /// </summary>
        private BasicB2CCustomer _b2cCustomerSource;
        private ManagedLinkTypeEnum _managedLink;
        /// <summary>
        /// Dirty flag: UpdateList reloads only while it is true, and UpdateListViewItems clears it
        /// after a reload.
        /// </summary>
        private Boolean _isUpdateLinksNeeded;
        /// <summary>
        /// Only removes rights: it blocks add and delete and skips the save before opening, but it
        /// can never grant a right the service refuses.
        /// </summary>
        private Boolean _forceReadOnly;
        /// <summary>
        /// Blocks all three actions, open included, whatever the service returns.
        /// </summary>
        private Boolean _forceDisabledActions;
        /// <summary>
        /// ShortView tags of the selected rows, rebuilt on each selection change; element 0 is the
        /// customer opened and the one reselected after a reload.
        /// </summary>
        private List<ShortView> _selectedLinkedB2CCustomers = new List<ShortView>();
        /// <summary>
        /// True during a reload so that selection events fired while items are cleared and re-added
        /// do not recompute rights; UpdateActions runs once at the end instead.
        /// </summary>
        private Boolean _refreshingList;
        /// <summary>
        /// Written by DisplayChoiceOnCreationMode inside AddClicking and read by AddClicked to
        /// decide where the new links come from.
        /// </summary>
        private CreationModeEnum _creationMode;
        /// <summary>
        /// Customer created by AddClicking in AddFast or AddWithEdition mode, linked by AddClicked;
        /// reset to null at each AddClicking so an earlier creation is not linked twice.
        /// </summary>
        private ShortView _createdContact;

        #endregion

        #region Components and controls variables

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.ColumnHeader columnName;

        #endregion

        #region Constructor - Destructor

        public OneToNRelationB2CCustomerLinks()
        {
            InitializeComponent();

            // The column is sized to the list before any customer is loaded.
            this.UpdateColumnsWidth();

            if (this.DesignMode == false)
            {
                // Charger les messages apres le if de design car sinon
                // on a une exception, le designer essaye de charger le
                // message et le fichier n'existe pas (chemin Binaries\ ).
                this.LoadMessages();
            }

            // Définition des actions par défaut.
            this.AddClicking += this.OneToNRelationLinks_AddClicking;
            // Clicking handlers may set Cancel to stop an action; Clicked handlers perform it.
            this.AddClicked += this.OneToNRelationLinks_AddClicked;
            this.OpenClicked += this.OneToNRelationLinks_OpenClicked;
            this.DeleteClicking += this.OneToNRelationLinks_DeleteClicking;
            this.DeleteClicked += this.OneToNRelationLinks_DeleteClicked;
        }

        /// <summary>
        /// Unsubscribes the five action handlers added in the constructor before disposing the
        /// designer components.
        /// </summary>
        protected override void Dispose(Boolean disposing)
        {
            if (disposing)
            {
                this.AddClicking -= this.OneToNRelationLinks_AddClicking;
                this.AddClicked -= this.OneToNRelationLinks_AddClicked;
                this.OpenClicked -= this.OneToNRelationLinks_OpenClicked;
                this.DeleteClicking -= this.OneToNRelationLinks_DeleteClicking;
                this.DeleteClicked -= this.OneToNRelationLinks_DeleteClicked;

                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion

        #region Static public methods

        /// <summary>
        /// Every service call passes _login, so this should run before
        /// InitializeSpecificContextOfUsing asks for a refresh.
        /// </summary>
        public void InitializeGeneralContextOfUsing(
            LoginView login,
            TorvoZo.Windows.Forms.IWindowManager windowManagerOwner)
        {
            _login = login;
            _windowManagerOwner = windowManagerOwner;
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Définition des informations contextuelles d'utilisation du control.
        /// </summary>
        /// <param name="b2cSource">Le B2CCustomer source de l'éditeur.</param>
        /// <param name="managedLinkType">Le type de liens gérés : parent ou enfant.</param>
        /// <param name="withRefresh">Défini si le control doit être rafraichit immédiatement ou non.</param>
        /// <param name="forceReadOnly">Défini si le control doit forcer les droits en lecture seul
        /// ou non. Ne pourra qu'enlever le droit d'avoir les droits en écriture, mais il ne sera 
        /// pas possible d'avoir des droits plus élever même si l'utilisateur les a s'il avait en
        /// lecture seule.</param>
        public void InitializeSpecificContextOfUsing(
            BasicB2CCustomer b2cSource,
            ManagedLinkTypeEnum managedLinkType,
            Boolean withRefresh,
            Boolean forceReadOnly)
        {
            _b2cCustomerSource = b2cSource;
            _managedLink = managedLinkType;
            _isUpdateLinksNeeded = withRefresh;
            _forceReadOnly = forceReadOnly;

            // With withRefresh the list loads now and the reload clears the flag; without it the
            // flag is set to true, so the next UpdateList call performs the load.
            if (_isUpdateLinksNeeded == true)
            {
                this.UpdateListViewItems();
            }
            else
            {
                _isUpdateLinksNeeded = true;
            }
        }

        /// <summary>
        /// Mettre à jour la liste des enfants.
        /// </summary>
        public void UpdateList()
        {
            // Does nothing until a context change or an action has marked the list dirty.
            if (_isUpdateLinksNeeded == true)
            {
                this.UpdateListViewItems();
            }
        }

        /// <summary>
        /// Définir la mise à jour des boutons actions.
        /// </summary>
        public void UpdateActions(Boolean forceDisabledActions)
        {
            // Rights are recomputed only when the flag really changes, so UpdateActions(true)
            // called twice in a row queries the service once; this overload then calls the private
            // parameterless UpdateActions.
            Boolean updateActions = _forceDisabledActions != forceDisabledActions;
            _forceDisabledActions = forceDisabledActions;
            if (updateActions == true)
            {
                this.UpdateActions();
            }
        }

        #endregion

        #region Overridden methods

        /// <summary>
        /// Keeps the single column as wide as the list's client area after each resize.
        /// </summary>
        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            this.UpdateColumnsWidth();
        }

        protected override void OnDockChanged(EventArgs e)
        {
            base.OnDockChanged(e);
            this.UpdateColumnsWidth();
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            this.UpdateColumnsWidth();
        }

        #endregion

        #region Local methods

        private static String FindMessage(LocalizationEnum localizationNumber)
        {
            // Looks up the text for a message number in the fixed domain; static because it reads
            // no instance state.
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (Int32)localizationNumber);
        }

        /// <summary>
        /// Replaces the designer's default column caption with the localized one; skipped in design
        /// mode by the constructor.
        /// </summary>
        private void LoadMessages()
        {
            columnName.Text = FindMessage(LocalizationEnum.ColumnName);
        }

        private void UpdateColumnsWidth()
        {
            // Guards against layout events that arrive before InitializeComponent has created the
            // column.
            if (columnName != null)
            {
                columnName.Width = listViewSelection.ClientSize.Width;
            }
        }

        private void UpdateListViewItems()
        {
            // With no source customer there is nothing to query, so the list and the dirty flag
            // are left unchanged.
            ShortView b2cSource = BasicB2CCustomer.BasicB2CCustomerToShortView(_b2cCustomerSource);
            if (b2cSource == null)
            {
                return;
            }

            // The parent form's cursor is saved and set to wait, then restored at the end; the
            // same pattern repeats in each action handler.
            Cursor currentCursor = null;
            if (this.ParentForm != null)
            {
                currentCursor = this.ParentForm.Cursor;
                this.ParentForm.Cursor = Cursors.WaitCursor;
            }

            // Remplissage de la liste. Les items sont triés par libellé.
            _refreshingList = true;
            // Rows are built into a sorted list first and swapped into the list view in one
            // AddRange.
            ListViewItem rememberedItem = null;
            // Item count before the reload; the old selection is restored only if the count is
            // unchanged.
            Int32 lastCount = listViewSelection.Items.Count;
            // Keys are label plus Id, so two customers labelled "Smith" with ids "7" and "12" get
            // distinct keys "Smith7" and "Smith12"; SortedList.Add would throw on a repeated key.
            SortedList<String, ListViewItem> sortedItems = new SortedList<String, ListViewItem>();
            ShortView[] linkedB2CCustomers = null;
            // Parents mode asks the service for the source's parents, children mode for its
            // children.
            if (_managedLink == ManagedLinkTypeEnum.Parents)
            {
                linkedB2CCustomers = B2CCustomerLinkServiceManager.MyInstance.GetParents(_login, b2cSource);
            }
            else
            {
                linkedB2CCustomers = B2CCustomerLinkServiceManager.MyInstance.GetChildren(_login, b2cSource);
            }

            if (linkedB2CCustomers != null && linkedB2CCustomers.Length > 0)
            {
                foreach (ShortView linkedB2CCustomer in linkedB2CCustomers)
                {
                    // The Tag keeps the ShortView so the selection handler can rebuild the mirror
                    // from the rows.
                    ListViewItem newItem = new ListViewItem(new String[] { linkedB2CCustomer.StringRepresentation });
                    newItem.Tag = linkedB2CCustomer;
                    // Gestion de l'item dont il faudra remettre le focus à la fin de la méthode...
                    if (_selectedLinkedB2CCustomers.Count > 0 && _selectedLinkedB2CCustomers[0].Id == linkedB2CCustomer.Id)
                    {
                        // Only the first previously selected customer is tracked for reselection.
                        rememberedItem = newItem;
                    }

                    sortedItems.Add(linkedB2CCustomer.StringRepresentation + linkedB2CCustomer.Id, newItem);
                }
            }

            // Clearing drops the current selection; the mirror is also emptied here so it stays
            // empty unless the remembered row is reselected below.
            listViewSelection.Items.Clear();
            _selectedLinkedB2CCustomers.Clear();
            if (sortedItems.Count > 0)
            {
                ListViewItem[] items = new ListViewItem[sortedItems.Count];
                sortedItems.Values.CopyTo(items, 0);
                // Rows arrive in key order, so the list shows the customers sorted by label.
                listViewSelection.Items.AddRange(items);
            }

            // Recouchage du focus et de la sélection. Peut avoir changé si besoin.
            if (listViewSelection.Items.Count > 0 && (lastCount == listViewSelection.Items.Count) && rememberedItem != null && listViewSelection.Items.Contains(rememberedItem) == true)
            {
                // Example: 3 rows before and 3 after with the remembered customer still present,
                // so it is selected again; after an add or delete the count differs and the list
                // ends with no selection.
                listViewSelection.SelectedIndices.Add(listViewSelection.Items.IndexOf(rememberedItem));
            }
            _refreshingList = false;

            // Definition de la mise à jour de connector list pointant sur cette liste.
            _isUpdateLinksNeeded = false;

            // Mise à jour des actions...
            this.UpdateActions();
            // Called after refilling because the new rows can change the list's client width.
            this.UpdateColumnsWidth();

            if (this.ParentForm != null)
            {
                this.ParentForm.Cursor = currentCursor;
            }
        }

        /// <summary>
        /// Computes the add, open and delete rights from the forced flags, the current selection
        /// and the link service, then pushes them to the base buttons.
        /// </summary>
        private void UpdateActions()
        {
            ShortView b2cSource = BasicB2CCustomer.BasicB2CCustomerToShortView(_b2cCustomerSource);

            // Les actions globales pour l'identité source...
            ValidationView result = null;
            // Add is considered only when neither forced flag is set; the service then has the
            // final say.
            Boolean allowAdd = _forceReadOnly == false && _forceDisabledActions == false;
            if (allowAdd == true)
            {
                if (_managedLink == ManagedLinkTypeEnum.Parents)
                {
                    // Parents mode passes null as the first customer and the source as the second;
                    // children mode reverses the two, matching the order used for open and remove.
                    result = B2CCustomerLinkServiceManager.MyInstance.GetLinkRight(_login, null, b2cSource, B2CCustomerLinksFunctionEnum.AddLink);
                }
                else
                {
                    // A source whose contact type is Contact gets add refused outright for
                    // children, without asking the service.
                    if (_b2cCustomerSource != null && _b2cCustomerSource.ContactType == B2CCustomerContactTypeEnum.Contact)
                    {
                        result = new ValidationView(false);
                    }
                    else
                    {
                        result = B2CCustomerLinkServiceManager.MyInstance.GetLinkRight(_login, b2cSource, null, B2CCustomerLinksFunctionEnum.AddLink);
                    }
                }
                // A null answer from the service counts as allowed.
                allowAdd = result == null || result.Value == true;
            }

            // Les actions sur les identités sélectionnés.
            Boolean allowOpen = _forceDisabledActions == false && _selectedLinkedB2CCustomers.Count == 1;
            // Open needs exactly one selected row and is not blocked by read-only, only by
            // disabled actions.
            if (allowOpen == true)
            {
                if (_managedLink == ManagedLinkTypeEnum.Parents)
                {
                    result = B2CCustomerLinkServiceManager.MyInstance.GetLinkRight(_login, _selectedLinkedB2CCustomers[0], b2cSource, B2CCustomerLinksFunctionEnum.OpenLinked);
                }
                else
                {
                    result = B2CCustomerLinkServiceManager.MyInstance.GetLinkRight(_login, b2cSource, _selectedLinkedB2CCustomers[0], B2CCustomerLinksFunctionEnum.OpenLinked);
                }
                allowOpen = result == null || result.Value == true;
            }
            // Delete requires every selected link to be removable: with 3 selected rows and the
            // second refused, the result is false and the third is never queried.
            Boolean allowDelete = _forceReadOnly == false && _forceDisabledActions == false && _selectedLinkedB2CCustomers.Count > 0;
            if (allowDelete == true)
            {
                foreach (ShortView selectedLink in _selectedLinkedB2CCustomers)
                {
                    if (_managedLink == ManagedLinkTypeEnum.Parents)
                    {
                        result = B2CCustomerLinkServiceManager.MyInstance.GetLinkRight(_login, selectedLink, b2cSource, B2CCustomerLinksFunctionEnum.RemoveLink);
                    }
                    else
                    {
                        result = B2CCustomerLinkServiceManager.MyInstance.GetLinkRight(_login, b2cSource, selectedLink, B2CCustomerLinksFunctionEnum.RemoveLink);
                    }
                    allowDelete = result == null || result.Value == true;
                    if (allowDelete == false)
                    {
                        break;
                    }
                }
            }

            // Appliqer les droits aux boutons...
            if (this.AllowAdd != allowAdd)
            {
                // Each flag is written only when it changes, so the base control is not updated
                // needlessly.
                this.AllowAdd = allowAdd;
            }
            if (this.AllowOpen != allowOpen)
            {
                this.AllowOpen = allowOpen;
            }
            if (this.AllowDelete != allowDelete)
            {
                this.AllowDelete = allowDelete;
            }
        }

        /// <summary>
        /// Prefers the manager of the secondary window form that hosts the control, so messages
        /// appear within that window; otherwise uses the owner passed at initialization.
        /// </summary>
        private TorvoZo.Windows.Forms.IWindowManager GetWindowManagerToUse()
        {
            TorvoZo.Windows.Forms.IWindowManager windowManagerToUse = _windowManagerOwner;
            Form form = this.FindForm();
            if (form is TorvoZo.Windows.Forms.SecondaryWindowForm)
            {
                windowManagerToUse = ((TorvoZo.Windows.Forms.SecondaryWindowForm)form).Manager;
            }

            return windowManagerToUse;
        }

        private void SaveB2CCustomer()
        {
            // Inside a property sheet form, all its storable objects are saved with the SetSaved
            // option, not only the source customer.
            TorvoZo.Windows.Forms.PropertySheetForm propertySheetForm = this.FindForm() as TorvoZo.Windows.Forms.PropertySheetForm;
            if (propertySheetForm != null)
            {
                propertySheetForm.SaveStorableObjects(TorvoZo.Windows.Forms.SaveOption.SetSaved);
            }
            else
            {
                // Pour les tests unitaires, car pas de window manager.
                if (_b2cCustomerSource != null)
                {
                    _b2cCustomerSource.Save();
                }
            }
        }

        #region EVENTS Methods

        private void OneToNRelationLinks_OpenClicked(object sender, EventArgs e)
        {
            // Open acts on the first selected customer only; with no selection it does nothing.
            if (_selectedLinkedB2CCustomers.Count == 0)
            {
                return;
            }

            Cursor currentCursor = null;
            if (this.ParentForm != null)
            {
                currentCursor = this.ParentForm.Cursor;
                this.ParentForm.Cursor = Cursors.WaitCursor;
            }

            // In forced read-only mode the hosting sheet is not saved before leaving it.
            if (_forceReadOnly == false)
            {
                // Sauvegarder la fiche de l'identité en cours d'édition.
                this.SaveB2CCustomer();
            }

            // Ouvrir la fiche de l'identité lié.
            B2CCustomerView linkedCustomerView = B2CCustomerServiceManager.MyInstance.GetFullView(_login, _selectedLinkedB2CCustomers[0].Id) as B2CCustomerView;
            // GetFullView's result is cast with as, so a null or non-B2CCustomerView result opens
            // nothing.
            if (linkedCustomerView != null)
            {
                // The window manager is disposed when the using block ends, after
                // OnSecondaryWindowRequired returns.
                using (B2CCustomerPropertySheetWindowManager customerWindow = new B2CCustomerPropertySheetWindowManager(_login, linkedCustomerView, false, false))
                {
                    PresentationLayerHelper.OnSecondaryWindowRequired(this.FindForm(), new TorvoZo.Windows.Forms.SecondaryWindowEventArgs(customerWindow));
                }
            }

            if (this.ParentForm != null)
            {
                this.ParentForm.Cursor = currentCursor;
            }
        }

        private void OneToNRelationLinks_AddClicking(object sender, CancelEventArgs e)
        {
            // Cleared first so a customer created by an earlier add is never linked again.
            _createdContact = null;

            Cursor currentCursor = null;
            if (this.ParentForm != null)
            {
                currentCursor = this.ParentForm.Cursor;
                this.ParentForm.Cursor = Cursors.WaitCursor;
            }

            // Sauvegarder la fiche de l'identité en cours d'édition.
            this.SaveB2CCustomer();

            // Vérification des droits d'ajout.
            ShortView b2cSource = BasicB2CCustomer.BasicB2CCustomerToShortView(_b2cCustomerSource);
            // Add rights are checked again at click time, with the same argument order as in
            // UpdateActions.
            ValidationView result = null;
            if (_managedLink == ManagedLinkTypeEnum.Parents)
            {
                result = B2CCustomerLinkServiceManager.MyInstance.GetLinkRight(_login, null, b2cSource, B2CCustomerLinksFunctionEnum.AddLink);
            }
            else
            {
                result = B2CCustomerLinkServiceManager.MyInstance.GetLinkRight(_login, b2cSource, null, B2CCustomerLinksFunctionEnum.AddLink);
            }

            // A refusal shows the service message and cancels, which also skips the mode chooser
            // below.
            if (result != null && result.Value == false)
            {
                HelperClass.ShowValidationViewMessage(this.GetWindowManagerToUse(), result);
                e.Cancel = true;
            }

            // Afficher le choix du mode de création.
            if (e.Cancel == false)
            {
                // Parents mode lets the user choose; children mode is always set to
                // AddFromObjectPad.
                this.DisplayChoiceOnCreationMode();

                // AddFromObjectPad needs no work here, because the selection window is opened in
                // AddClicked.
                if (_creationMode == CreationModeEnum.AddFast || _creationMode == CreationModeEnum.AddWithEdition)
                {
                    B2CCustomerView newB2CCustomer = null;
                    if (_managedLink == ManagedLinkTypeEnum.Parents)
                    {
                        // The new group is created for the source's Id; children mode creates
                        // nothing, so it cancels just below.
                        newB2CCustomer = B2CCustomerServiceManager.MyInstance.CreateNewB2CCustomerGroup(_login, b2cSource.Id);
                    }
                    else
                    {
                        // Pas implementer pour les enfants dans les groupes...
                        newB2CCustomer = null;
                    }

                    // A failed creation cancels the add.
                    if (newB2CCustomer != null)
                    {
                        // AddWithEdition opens the new customer in a property sheet; AddFast
                        // stores it at once through UpdateObject and cancels if that is refused.
                        if (_creationMode == CreationModeEnum.AddWithEdition)
                        {
                            // Ouvrir la fiche pour éditer la nouvelle personne.
                            using (B2CCustomerPropertySheetWindowManager customerWindow = new B2CCustomerPropertySheetWindowManager(_login, newB2CCustomer, false, false))
                            {
                                PresentationLayerHelper.OnSecondaryWindowRequired(this.FindForm(), new TorvoZo.Windows.Forms.SecondaryWindowEventArgs(customerWindow));
                            }
                        }
                        else
                        {
                            // Sauvegarder la nouvelle personne.
                            result = B2CCustomerServiceManager.MyInstance.UpdateObject(_login, newB2CCustomer);
                            if (result != null && result.Value == false)
                            {
                                HelperClass.ShowValidationViewMessage(this.GetWindowManagerToUse(), result);
                                e.Cancel = true;
                            }
                        }

                        // On récupère le short view de l'identité qu'on vient de créer car
                        // on ne la retourne pas avec la méthode de création...
                        if (e.Cancel == false)
                        {
                            // The add goes on only if the created customer can be read back as a
                            // ShortView, which AddClicked then links.
                            _createdContact = B2CCustomerServiceManager.MyInstance.GetShortView(_login, newB2CCustomer.Id);
                            e.Cancel = _createdContact == null;
                        }
                    }
                    else
                    {
                        e.Cancel = true;
                    }
                }
                else if (_creationMode == CreationModeEnum.None)
                {
                    // Closing the chooser without a choice cancels the add.
                    e.Cancel = true;
                }
            }

            if (this.ParentForm != null)
            {
                this.ParentForm.Cursor = currentCursor;
            }
        }

        private void OneToNRelationLinks_AddClicked(object sender, EventArgs e)
        {
            // Without a source customer no link can be made.
            ShortView b2cSource = BasicB2CCustomer.BasicB2CCustomerToShortView(_b2cCustomerSource);
            if (b2cSource == null)
            {
                return;
            }

            Cursor currentCursor = null;
            if (this.ParentForm != null)
            {
                currentCursor = this.ParentForm.Cursor;
                this.ParentForm.Cursor = Cursors.WaitCursor;
            }

            // Manipulation selon le mode choisi par l'utilisateur.
            List<ShortView> directAdditions = new List<ShortView>();
            // Builds the list of customers to link: the contact created in AddClicking, or the
            // customers picked in the selection window.
            switch (_creationMode)
            {
                case CreationModeEnum.AddFast:
                case CreationModeEnum.AddWithEdition:
                    {
                        // _createdContact can be null here only if AddClicking let the add go on
                        // without creating one.
                        if(_createdContact != null)
                        {
                            directAdditions.Add(_createdContact);
                        }
                    }
                    break;

                case CreationModeEnum.AddFromObjectPad:
                    {
                        // Ouvrir une fenêtre de sélection...
                        Torvozo.Application.ObjectPadWindowManager objectPad = null;
                        // The selection window is built for the source Id and differs by
                        // direction.
                        if (_managedLink == ManagedLinkTypeEnum.Parents)
                        {
                            objectPad = new B2CParentsObjectPadWindowManager(_login, b2cSource.Id);
                        }
                        else
                        {
                            objectPad = new B2CChildrenObjectPadWindowManager(_login, b2cSource.Id);
                        }

                        if (objectPad != null)
                        {
                            PresentationLayerHelper.OnSecondaryWindowRequired(this.FindForm(), new TorvoZo.Windows.Forms.SecondaryWindowEventArgs(objectPad));

                            // Nothing is added unless the window closed with OK and at least one
                            // id selected.
                            if (objectPad.DialogResult == DialogResult.OK &&
                                objectPad.SelectedIds != null && objectPad.SelectedIds.Length > 0)
                            {
                                foreach (Object selectedId in objectPad.SelectedIds)
                                {
                                    // Each selected id is read as a String; null or empty ids are
                                    // skipped, as are ids the service cannot resolve.
                                    if (String.IsNullOrEmpty((String)selectedId) == false)
                                    {
                                        ShortView selectedShortView = B2CCustomerServiceManager.MyInstance.GetShortView(_login, (String)selectedId);
                                        if (selectedShortView != null)
                                        {
                                            directAdditions.Add(selectedShortView);
                                        }
                                    }
                                }
                            }

                            // Disposed explicitly because this window manager is not wrapped in a
                            // using block.
                            objectPad.Dispose();
                        }
                    }
                    break;
            }

            // Ajout des liens pour la liste d'identités ajoutées directement.
            if (directAdditions != null && directAdditions.Count > 0)
            {
                // Links are added one at a time; a refusal shows its message and the loop goes on,
                // so some links may be added and others not.
                foreach (ShortView addedCustomer in directAdditions)
                {
                    ValidationView result = null;
                    if (_managedLink == ManagedLinkTypeEnum.Parents)
                    {
                        result = B2CCustomerLinkServiceManager.MyInstance.AddParentLink(_login, b2cSource, addedCustomer);
                    }
                    else
                    {
                        result = B2CCustomerLinkServiceManager.MyInstance.AddChildLink(_login, b2cSource, addedCustomer);
                    }

                    if (result != null && result.Value == false)
                    {
                        HelperClass.ShowValidationViewMessage(this.GetWindowManagerToUse(), result);
                    }
                }

                // Mise à jour des valeurs de la liste...
                _isUpdateLinksNeeded = true;
                // The list is reloaded only when at least one customer was submitted, whatever the
                // service answered.
                this.UpdateListViewItems();
            }

            if (this.ParentForm != null)
            {
                this.ParentForm.Cursor = currentCursor;
            }
        }

        /// <summary>
        /// Saves the hosting sheet, then asks for confirmation; any answer other than Yes, or an
        /// empty selection, cancels the delete.
        /// </summary>
        private void OneToNRelationLinks_DeleteClicking(object sender, CancelEventArgs e)
        {
            Cursor currentCursor = null;
            if (this.ParentForm != null)
            {
                currentCursor = this.ParentForm.Cursor;
                this.ParentForm.Cursor = Cursors.WaitCursor;
            }

            // Sauvegarder la fiche de l'identité en cours d'édition.
            this.SaveB2CCustomer();

            // Demander confirmation avant de supprimer le lien.
            if (_selectedLinkedB2CCustomers.Count > 0)
            {
                String message = String.Empty;
                if (_managedLink == ManagedLinkTypeEnum.Parents)
                {
                    // The singular or plural wording depends on the list view's own selected row
                    // count.
                    message = this.listViewSelection.SelectedItems.Count == 1 ? FindMessage(LocalizationEnum.ConfirmDeleteOneParent) : FindMessage(LocalizationEnum.ConfirmDeleteSeveralParents);
                }
                else
                {
                    message = this.listViewSelection.SelectedItems.Count == 1 ? FindMessage(LocalizationEnum.ConfirmDeleteOneChild) : FindMessage(LocalizationEnum.ConfirmDeleteSeveralChildren);
                }

                // The question box uses an empty title.
                TorvoZo.Windows.Forms.StandardMessageBoxButtons result = HelperClass.ShowQuestionMessageBox(this.GetWindowManagerToUse(), message, String.Empty);
                if (result != TorvoZo.Windows.Forms.StandardMessageBoxButtons.Yes)
                {
                    e.Cancel = true;
                }
            }
            else
            {
                e.Cancel = true;
            }

            if (this.ParentForm != null)
            {
                this.ParentForm.Cursor = currentCursor;
            }
        }

        /// <summary>
        /// Removes every selected link, then reloads the list.
        /// </summary>
        private void OneToNRelationLinks_DeleteClicked(object sender, EventArgs e)
        {
            if (_selectedLinkedB2CCustomers.Count == 0)
            {
                return;
            }

            Cursor currentCursor = null;
            if (this.ParentForm != null)
            {
                currentCursor = this.ParentForm.Cursor;
                this.ParentForm.Cursor = Cursors.WaitCursor;
            }

            // Suppression des liens...
            ShortView b2cSource = BasicB2CCustomer.BasicB2CCustomerToShortView(_b2cCustomerSource);
            // Each removal is independent: a refused one shows its message and the rest are still
            // tried.
            foreach (ShortView selectedLink in _selectedLinkedB2CCustomers)
            {
                ValidationView result = null;
                if (_managedLink == ManagedLinkTypeEnum.Parents)
                {
                    result = B2CCustomerLinkServiceManager.MyInstance.RemoveParentLink(_login, b2cSource, selectedLink);
                }
                else
                {
                    result = B2CCustomerLinkServiceManager.MyInstance.RemoveChildLink(_login, b2cSource, selectedLink);
                }

                if (result != null && result.Value == false)
                {
                    HelperClass.ShowValidationViewMessage(this.GetWindowManagerToUse(), result);
                }
            }

            // Mise à jour des valeurs de la liste...
            _isUpdateLinksNeeded = true;
            // The list is reloaded after the loop, even if every removal was refused.
            this.UpdateListViewItems();

            if (this.ParentForm != null)
            {
                this.ParentForm.Cursor = currentCursor;
            }
        }

        /// <summary>
        /// Rebuilds the selection mirror from the selected rows' tags on every selection change,
        /// including those made during a reload.
        /// </summary>
        private void listViewSelection_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Réinitialiser la liste des sélections.
            _selectedLinkedB2CCustomers.Clear();
            if (listViewSelection.SelectedItems.Count > 0)
            {
                // Moves the focus to the first selected row.
                listViewSelection.FocusedItem = listViewSelection.SelectedItems[0];

                // Stocker les identités sélectionnées.
                foreach (ListViewItem item in listViewSelection.SelectedItems)
                {
                    // Rows whose Tag is not a ShortView are left out of the mirror.
                    if (item != null && item.Tag != null && item.Tag is ShortView)
                    {
                        _selectedLinkedB2CCustomers.Add(item.Tag as ShortView);
                    }
                }
            }

            // Actualisation des actions...
            if (_refreshingList == false)
            {
                // Skipped during a reload; UpdateListViewItems calls UpdateActions itself when it
                // finishes.
                this.UpdateActions();
            }
        }

        #endregion

        /// <summary>
        /// Sets _creationMode: in parents mode from a three-item chooser window, in children mode
        /// directly to AddFromObjectPad.
        /// </summary>
        private void DisplayChoiceOnCreationMode()
        {
            //Les liens enfants on toujours une création en mode AddFromObjectPad...
            _creationMode = CreationModeEnum.None;
            if (_managedLink == ManagedLinkTypeEnum.Parents)
            {
                // Each item is keyed by the enum name and shows the localized label; the item
                // objects themselves identify the choice afterwards.
                ListItemView firstItem = new ListItemView(CreationModeEnum.AddFast.ToString(), FindMessage(LocalizationEnum.ParentAddFast));
                ListItemView secondItem = new ListItemView(CreationModeEnum.AddWithEdition.ToString(), FindMessage(LocalizationEnum.ParentAddWithEdition));
                ListItemView thirdItem = new ListItemView(CreationModeEnum.AddFromObjectPad.ToString(), FindMessage(LocalizationEnum.ParentAddFromSearch));
                Object[] elements = new Object[] { firstItem, secondItem, thirdItem };
                using (Torvozo.Application.ListWindowManager creationModeChoice = new Torvozo.Application.ListWindowManager(TorvoZo.Windows.Forms.TypeDisplay.ListViewDetails, elements))
                {
                    creationModeChoice.TitleText = FindMessage(LocalizationEnum.ParentAddTitle);
                    creationModeChoice.DefinitionText = FindMessage(LocalizationEnum.ParentAddDefinitionText);
                    creationModeChoice.TitleIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.B2CCustomer");
                    creationModeChoice.DefinitionImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.B2CCustomer", 32, 32);
                    creationModeChoice.ControlHeader = String.Empty;
                    PresentationLayerHelper.OnSecondaryWindowRequired(this.FindForm(), new TorvoZo.Windows.Forms.SecondaryWindowEventArgs(creationModeChoice));
                    // Any dismissal other than OK with a selected item leaves the mode as None.
                    if (creationModeChoice.DialogResult == DialogResult.OK && creationModeChoice.SelectedObject != null)
                    {
                        // The choice is found by reference; any selected object other than the
                        // first two items counts as AddFromObjectPad.
                        if (creationModeChoice.SelectedObject == firstItem)
                        {
                            _creationMode = CreationModeEnum.AddFast;
                        }
                        else if (creationModeChoice.SelectedObject == secondItem)
                        {
                            _creationMode = CreationModeEnum.AddWithEdition;
                        }
                        else
                        {
                            _creationMode = CreationModeEnum.AddFromObjectPad;
                        }
                    }

                    // The icon and bitmap given to the chooser are disposed here, before the using
                    // block disposes the chooser itself.
                    if (creationModeChoice.TitleIcon != null)
                    {
                        creationModeChoice.TitleIcon.Dispose();
                    }
                    if (creationModeChoice.DefinitionImage != null)
                    {
                        creationModeChoice.DefinitionImage.Dispose();
                    }
                }
            }
            else
            {
                _creationMode = CreationModeEnum.AddFromObjectPad;
            }
        }
        #endregion

        #region Windows Forms Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.columnName = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // listViewSelection
            // 
            this.listViewSelection.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnName});
            this.listViewSelection.Size = new System.Drawing.Size(324, 144);
            this.listViewSelection.SelectedIndexChanged += new System.EventHandler(this.listViewSelection_SelectedIndexChanged);
            // 
            // columnName
            // 
            this.columnName.Text = "Name";
            this.columnName.Width = 320;
            // 
            // OneToNRelationB2CCustomerLinks
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Customization = ((TorvoZo.Windows.Forms.OneToNRelationCustomization)((((TorvoZo.Windows.Forms.OneToNRelationCustomization.Right | TorvoZo.Windows.Forms.OneToNRelationCustomization.Top) 
            | TorvoZo.Windows.Forms.OneToNRelationCustomization.Delete) 
            | TorvoZo.Windows.Forms.OneToNRelationCustomization.Open)));
            this.Name = "OneToNRelationB2CCustomerLinks";
            this.SelectedObjects = new object[0];
            this.Size = new System.Drawing.Size(351, 144);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion


    }
}

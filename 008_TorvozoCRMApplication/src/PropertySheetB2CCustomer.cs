/*
 * Edits one B2C customer in a property sheet by keeping the customer object and the form controls
 * in step in both directions. When the customer raises PropertyChanged,
 * B2CCustomer_PropertyChanged copies the named property, or every property for "AllProperties",
 * into its control and re-evaluates the mandatory fields. The TextChanged and CheckedChanged
 * handlers write edits back into the customer. When _isGenericManagement is true, both directions
 * are skipped, and Load instead builds a ControlGenericDisplayer inside panelFeatures. The
 * history, family and group tabs fetch their data only when selected and only while their _refresh
 * flag is set.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;
using Torvozo.AddOnCGL;
using TorvoZo.Resources;
using Torvozo.Helpers;


namespace Torvozo.CRMApplication

{
    /// <summary>
    /// Permet d'afficher un client VIP
    /// </summary>
    internal partial class PropertySheetB2CCustomer : PropertySheetControl
    {
        /// <summary>
        /// Permet de tester si les champs obligatoires ont une valeur affectée, diffèrent de la valeur null et de la chaine vide
        /// </summary>
        private Boolean CheckMandatoryFields()
        {
            // Starts true and is ANDed with one test per field that the service marks as
            // mandatory. If no field is mandatory, the result stays true. Because &&
            // short-circuits, a null check always runs before Trim. Once result is false, the
            // later tests are not evaluated. For example, a mandatory Address1 of "  " trims to ""
            // and makes the result false.
            Boolean result = true;


            // Each field's mandatory status is read from the B2CCustomerServiceManager singleton
            // on every call. A change in that configuration therefore takes effect the next time
            // this runs.
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Address1) == true)
            {
                result = (result && (this.B2CCustomer.Address1 != null) && (String.IsNullOrEmpty(this.B2CCustomer.Address1.Trim()) == false));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Address2) == true)
            {
                result = (result && (this.B2CCustomer.Address2 != null) && (String.IsNullOrEmpty(this.B2CCustomer.Address2.Trim()) == false));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Address3) == true)
            {
                result = (result && (this.B2CCustomer.Address3 != null) && (String.IsNullOrEmpty(this.B2CCustomer.Address3.Trim()) == false));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Address4) == true)
            {
                result = (result && (this.B2CCustomer.Address4 != null) && (String.IsNullOrEmpty(this.B2CCustomer.Address4.Trim()) == false));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.BirthDate) == true)
            {
                result = (result && (this.B2CCustomer.BirthDate != null));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.B2CCustomerTypeId) == true)
            {
                // The customer type must be non-null, not blank after trimming, and also not the
                // literal text "None". A type id of "None" fails, just like an empty one.
                result = (result && (this.B2CCustomer.B2CCustomerTypeId != null) && (String.IsNullOrEmpty(this.B2CCustomer.B2CCustomerTypeId.Trim()) == false)
                            && (this.B2CCustomer.B2CCustomerTypeId != "None"));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.CountryId) == true)
            {
                result = (result && (this.B2CCustomer.CountryId != null) && (String.IsNullOrEmpty(this.B2CCustomer.CountryId.Trim()) == false));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.FaxNumber) == true)
            {
                result = (result && (this.B2CCustomer.FaxNumber != null) && (String.IsNullOrEmpty(this.B2CCustomer.FaxNumber.Trim()) == false));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Kind) == true)
            {
                // Kind only needs to differ from B2CCustomerKindEnum.None. The radio handlers
                // below set Female or Male, so checking either button satisfies this.
                result = (result && (this.B2CCustomer.Kind != B2CCustomerKindEnum.None));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.HeadingId) == true)
            {
                result = (result && (this.B2CCustomer.HeadingId != null) && (String.IsNullOrEmpty(this.B2CCustomer.HeadingId.Trim()) == false));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.EMail) == true)
            {
                result = (result && (this.B2CCustomer.EMail != null) && (String.IsNullOrEmpty(this.B2CCustomer.EMail.Trim()) == false));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.MobilePhoneNumber) == true)
            {
                result = (result && (this.B2CCustomer.MobilePhoneNumber != null) && (String.IsNullOrEmpty(this.B2CCustomer.MobilePhoneNumber.Trim()) == false));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.LastName) == true)
            {
                result = (result && (this.B2CCustomer.LastName != null) && (String.IsNullOrEmpty(this.B2CCustomer.LastName.Trim()) == false));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.NationalityId) == true)
            {
                result = (result && (this.B2CCustomer.NationalityId != null) && (String.IsNullOrEmpty(this.B2CCustomer.NationalityId.Trim()) == false));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.PhoneNumber) == true)
            {
                result = (result && (this.B2CCustomer.PhoneNumber != null) && (String.IsNullOrEmpty(this.B2CCustomer.PhoneNumber.Trim()) == false));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Photo) == true)
            {
                // The photo only needs to be non-null; its content is not inspected.
                result = (result && (this.B2CCustomer.Photo != null));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.FirstName) == true)
            {
                result = (result && (this.B2CCustomer.FirstName != null) && (String.IsNullOrEmpty(this.B2CCustomer.FirstName.Trim()) == false));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Town) == true)
            {
                result = (result && (this.B2CCustomer.Town != null) && (String.IsNullOrEmpty(this.B2CCustomer.Town.Trim()) == false));
            }
            if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.ZipCode) == true)
            {
                result = (result && (this.B2CCustomer.ZipCode != null) && (String.IsNullOrEmpty(this.B2CCustomer.ZipCode.Trim()) == false));
            }
            // The value goes to UpdateMandatoryDataFilled each time the customer raises
            // PropertyChanged outside generic management.
            return result;

        }
        #region Events

        /// <summary>
        /// Pushes customer values into the controls. Each block runs when its own property name is
        /// raised or when the pseudo-name "AllProperties" is raised, which refreshes every control
        /// in one call. Setting a control's value fires that control's handler below, which writes
        /// the same value back into the customer.
        /// </summary>
        private void B2CCustomer_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // Without a customer there is nothing to show, so the event is ignored.
            if (this.B2CCustomer == null)
                return;

            // In generic management the generic displayer shows the data, so none of these
            // controls is touched.
            if (_isGenericManagement == false)
            {
                // Runs for every property name, before any control is updated. The mandatory
                // status therefore follows each change, including changes to fields not shown
                // here.
                UpdateMandatoryDataFilled(CheckMandatoryFields());

                if ((e.PropertyName == "Address1") || (e.PropertyName == "AllProperties"))
                {
                    textBoxAddress1.Text = this.B2CCustomer.Address1;
                }
                if ((e.PropertyName == "Address2") || (e.PropertyName == "AllProperties"))
                {
                    textBoxAddress2.Text = this.B2CCustomer.Address2;
                }
                if ((e.PropertyName == "Address3") || (e.PropertyName == "AllProperties"))
                {
                    textBoxAddress3.Text = this.B2CCustomer.Address3;
                }
                if ((e.PropertyName == "Address4") || (e.PropertyName == "AllProperties"))
                {
                    textBoxAddress4.Text = this.B2CCustomer.Address4;
                }
                if ((e.PropertyName == "B2BCustomerId") || (e.PropertyName == "AllProperties"))
                {
                    // A relation is shown only when the id is non-empty and is a key of
                    // _b2bCustomers. An id missing from that dictionary shows an empty selection
                    // rather than failing.
                    if ((string.IsNullOrEmpty(this.B2CCustomer.B2BCustomerId) == false) && (_b2bCustomers.ContainsKey(this.B2CCustomer.B2BCustomerId) == true))
                    {
                        oneToOneRelationB2BCustomer.SelectedObject = _b2bCustomers[this.B2CCustomer.B2BCustomerId];
                    }
                    else
                    {
                        oneToOneRelationB2BCustomer.SelectedObject = null;
                    }
                }
                if ((e.PropertyName == "B2CCustomerTypeId") || (e.PropertyName == "AllProperties"))
                {
                    // Same rule as the other relations: the id must be present in
                    // _b2cCustomerTypes, otherwise the selection is cleared.
                    if ((string.IsNullOrEmpty(this.B2CCustomer.B2CCustomerTypeId) == false) && (_b2cCustomerTypes.ContainsKey(this.B2CCustomer.B2CCustomerTypeId) == true))
                    {
                        oneToOneRelationB2CCustomerType.SelectedObject = _b2cCustomerTypes[this.B2CCustomer.B2CCustomerTypeId];
                    }
                    else
                    {
                        oneToOneRelationB2CCustomerType.SelectedObject = null;
                    }
                }
                if ((e.PropertyName == "BadAddress") || (e.PropertyName == "AllProperties"))
                {
                    checkBoxBadAddress.Checked = this.B2CCustomer.BadAddress;
                }
                if ((e.PropertyName == "BirthDate") || (e.PropertyName == "AllProperties"))
                {
                    // The birth date goes straight into the picker, even when BirthDateUnknown is
                    // set.
                    dateTimePickerBirthDate.Value = this.B2CCustomer.BirthDate;
                }
                if ((e.PropertyName == "BirthDateUnknown") || (e.PropertyName == "AllProperties"))
                {
                    checkBoxBirthDateUnknown.Checked = this.B2CCustomer.BirthDateUnknown;
                }
                if ((e.PropertyName == "Comment") || (e.PropertyName == "AllProperties"))
                {
                    textBoxComment.Text = this.B2CCustomer.Comment;
                }
                if ((e.PropertyName == "CountryId") || (e.PropertyName == "AllProperties"))
                {
                    // The country is looked up in _countries. An unknown or empty id clears the
                    // selection.
                    if ((string.IsNullOrEmpty(this.B2CCustomer.CountryId) == false) && (_countries.ContainsKey(this.B2CCustomer.CountryId) == true))
                    {
                        oneToOneRelationCountry.SelectedObject = _countries[this.B2CCustomer.CountryId];
                    }
                    else
                    {
                        oneToOneRelationCountry.SelectedObject = null;
                    }
                }
                if ((e.PropertyName == "EMail") || (e.PropertyName == "AllProperties"))
                {
                    textBoxEMail.Text = this.B2CCustomer.EMail;
                }
                if ((e.PropertyName == "ExternalReference") || (e.PropertyName == "AllProperties"))
                {
                    textBoxExternalRef.Text = this.B2CCustomer.ExternalReference;
                }
                if ((e.PropertyName == "FaxNumber") || (e.PropertyName == "AllProperties"))
                {
                    textBoxFax.Text = this.B2CCustomer.FaxNumber;
                }
                if ((e.PropertyName == "FirstName") || (e.PropertyName == "AllProperties"))
                {
                    textBoxFirstName.Text = this.B2CCustomer.FirstName;
                }
                if ((e.PropertyName == "HeadingId") || (e.PropertyName == "AllProperties"))
                {
                    // The heading is looked up in _headings by id. An unknown or empty id clears
                    // the selection.
                    if ((string.IsNullOrEmpty(this.B2CCustomer.HeadingId) == false) && (_headings.ContainsKey(this.B2CCustomer.HeadingId) == true))
                    {
                        oneToOneRelationHeading.SelectedObject = _headings[this.B2CCustomer.HeadingId];
                    }
                    else
                    {
                        oneToOneRelationHeading.SelectedObject = null;
                    }
                }
                if ((e.PropertyName == "InternalReference") || (e.PropertyName == "AllProperties"))
                {
                    textBoxInternalRef.Text = this.B2CCustomer.InternalReference;
                }
                if ((e.PropertyName == "Kind") || (e.PropertyName == "AllProperties"))
                {
                    // None clears both buttons, and Female and Male check exactly one. Any other
                    // value leaves the buttons as they were.
                    switch (this.B2CCustomer.Kind)
                    {
                        case B2CCustomerKindEnum.None:
                            // Unchecking raises the radio handlers, but they write Kind only when
                            // their button becomes checked. Clearing both therefore never writes a
                            // value back.
                            radioButtonMale.Checked = false;
                            radioButtonFemale.Checked = false;
                            break;
                        case B2CCustomerKindEnum.Female:
                            radioButtonFemale.Checked = true;
                            radioButtonMale.Checked = false;
                            break;
                        case B2CCustomerKindEnum.Male:
                            radioButtonFemale.Checked = false;
                            radioButtonMale.Checked = true;
                            break;
                    }
                }
                if ((e.PropertyName == "LastName") || (e.PropertyName == "AllProperties"))
                {
                    textBoxName.Text = this.B2CCustomer.LastName;
                }
                if ((e.PropertyName == "MailingAllowed") || (e.PropertyName == "AllProperties"))
                {
                    checkBoxMailingAllowed.Checked = this.B2CCustomer.MailingAllowed;
                }
                if ((e.PropertyName == "CommercialMailingAllowed") || (e.PropertyName == "AllProperties"))
                {
                    checkBoxCommercialOffers.Checked = this.B2CCustomer.CommercialMailingAllowed;
                }
                if ((e.PropertyName == "ThirdPartMailingAllowed") || (e.PropertyName == "AllProperties"))
                {
                    checkBoxThirdPartMailing.Checked = this.B2CCustomer.ThirdPartMailingAllowed;
                }
                if ((e.PropertyName == "MobilePhoneNumber") || (e.PropertyName == "AllProperties"))
                {
                    textBoxMobilePhone.Text = this.B2CCustomer.MobilePhoneNumber;
                }
                if ((e.PropertyName == "NationalityId") || (e.PropertyName == "AllProperties"))
                {
                    // The nationality is looked up in _nationalities. An unknown or empty id
                    // clears the selection.
                    if ((string.IsNullOrEmpty(this.B2CCustomer.NationalityId) == false) && (_nationalities.ContainsKey(this.B2CCustomer.NationalityId) == true))
                    {
                        oneToOneRelationNationality.SelectedObject = _nationalities[this.B2CCustomer.NationalityId];
                    }
                    else
                    {
                        oneToOneRelationNationality.SelectedObject = null;
                    }
                }
                if ((e.PropertyName == "PhoneNumber") || (e.PropertyName == "AllProperties"))
                {
                    textBoxPhone.Text = this.B2CCustomer.PhoneNumber;
                }
                if ((e.PropertyName == "Photo") || (e.PropertyName == "AllProperties"))
                {
                    // The photo panel is redrawn through UpdatePanelPhoto instead of a simple
                    // property assignment.
                    UpdatePanelPhoto(this.B2CCustomer.Photo);
                }
                if ((e.PropertyName == "Town") || (e.PropertyName == "AllProperties"))
                {
                    textBoxTown.Text = this.B2CCustomer.Town;
                }
                if ((e.PropertyName == "ZipCode") || (e.PropertyName == "AllProperties"))
                {
                    textBoxZipCode.Text = this.B2CCustomer.ZipCode;
                }
                if ((e.PropertyName == "FamilyId") || (e.PropertyName == "AllProperties"))
                {
                    // The family list is kept small. It holds the _familyNone entry plus at most
                    // the current family, which is fetched on demand from FamilyServiceManager.
                    string currentFamilyId = this.B2CCustomer.FamilyId;
                    ShortView currentFamilyShortView = null;

                    // An empty FamilyId selects the _familyNone placeholder entry instead of null.
                    if (String.IsNullOrEmpty(currentFamilyId) == true)
                        oneToOneRelationFamily.SelectedObject = _familyNone;
                    else
                    {
                        // The family is fetched with the current _login. A null result is handled
                        // below by falling back to _familyNone.
                        currentFamilyShortView = FamilyServiceManager.MyInstance.GetShortView(_login, currentFamilyId);

                        // The dictionary key is the view's Id followed by its ToString text. The
                        // same id with different display text therefore counts as not in the list
                        // and triggers a rebuild.
                        Boolean currentFamilyInList = false;
                        // on regarde si la vue courante ne se trouve pas deja dans la liste
                        if (currentFamilyShortView != null)
                            currentFamilyInList = _families.ContainsKey(currentFamilyShortView.Id + currentFamilyShortView.ToString());

                        if (currentFamilyInList == false)
                        {
                            // The list is rebuilt from scratch. Any previously loaded families are
                            // dropped, leaving _familyNone first and then the current family, if
                            // it was found.
                            _families.Clear();
                            _familiesInList.Clear();
                            _familiesInList.Add(_familyNone);

                            // la vue ne faisant pas partie de la liste, on l'ajoute et on met la liste à jour
                            if (currentFamilyShortView != null)
                            {
                                OneToOneRelationStruct oneToOne = new OneToOneRelationStruct(currentFamilyShortView, currentFamilyShortView.StringRepresentation);
                                _familiesInList.Add(oneToOne);
                                _families[currentFamilyShortView.Id + currentFamilyShortView.ToString()] = oneToOne;
                                currentFamilyInList = true;
                            }

                            // mise à jour de la liste
                            _refreshingFamilyList = true;
                            oneToOneRelationFamily.FillValuesList(_familiesInList.ToArray());
                            _refreshingFamilyList = false;
                        }

                        // This is still false only when the service returned no view. In that case
                        // the placeholder is shown even though FamilyId is set.
                        if (currentFamilyInList == true)
                            oneToOneRelationFamily.SelectedObject = _families[currentFamilyShortView.Id + currentFamilyShortView.ToString()];
                        else
                            oneToOneRelationFamily.SelectedObject = _familyNone;
                    }

                    // A family counts as present only when the id is non-empty and the service
                    // resolved it to a view.
                    _b2cHasFamily = String.IsNullOrEmpty(currentFamilyId) == false && currentFamilyShortView != null;

                    // Called after _b2cHasFamily is updated, so the property context reflects the
                    // new family state.
                    UpdatePropertyContext();

                    // Marks the family report as stale, only when it is not already pending and a
                    // family exists. The simulated Selecting event for the current tab loads the
                    // family report at once if the family tab is showing. Otherwise _refreshFamily
                    // stays true until that tab is selected. If the current tab is another one
                    // whose own refresh flag is set, that tab's data is loaded by this call as
                    // well.
                    if ((_refreshFamily == false) && (_b2cHasFamily == true))
                    {
                        _refreshFamily = true;

                        // on relance la sélection de l'onglet courant pour forcer le rafraichissement de la famille au cas où l'affichage est de type en ligne
                        tabControl_Selecting(this, new TabControlCancelEventArgs(tabControl.SelectedTab, tabControl.SelectedIndex, false, TabControlAction.Selecting));
                    }
                }
                if ((e.PropertyName == "FamilyHead") || (e.PropertyName == "AllProperties"))
                {
                    // The family-head flag is copied directly to its check box.
                    checkBoxFamilyHead.Checked = this.B2CCustomer.FamilyHead;
                }
                if ((e.PropertyName == "FiliationBondId") || (e.PropertyName == "AllProperties"))
                {
                    // The filiation bond is looked up in _filiationBonds. An unknown or empty id
                    // clears the selection.
                    if ((string.IsNullOrEmpty(this.B2CCustomer.FiliationBondId) == false) && (_filiationBonds.ContainsKey(this.B2CCustomer.FiliationBondId) == true))
                    {
                        oneToOneRelationFiliationBond.SelectedObject = _filiationBonds[this.B2CCustomer.FiliationBondId];
                    }
                    else
                    {
                        oneToOneRelationFiliationBond.SelectedObject = null;
                    }
                }
                if ((e.PropertyName == "CardsQuantityAllowed") || (e.PropertyName == "AllProperties"))
                {
                    // Only CardQuantityEnum.One checks the single-card button. Every other value
                    // checks the several-cards button.
                    radioButtonOneCard.Checked = (this.B2CCustomer.CardsQuantityAllowed == CardQuantityEnum.One);
                    radioButtonSeveralCards.Checked = (radioButtonOneCard.Checked == false);

                    // A change in the allowed card quantity changes which properties and card
                    // actions apply. Both are refreshed, and on a card quantity change alone the
                    // filiation bond selection is cleared.
                    UpdatePropertyContext();
                    oneToNRelationCards.UpdateActions();
                    // On "AllProperties" the filiation bond set earlier in this same call is kept.
                    // Only a change to CardsQuantityAllowed alone clears it.
                    if (e.PropertyName == "CardsQuantityAllowed")
                        oneToOneRelationFiliationBond.SelectedObject = null;
                }
            }
        }

        /// <summary>
        /// Does something only in generic management. The displayer is created at most once,
        /// because it is built only while _createdControlGenericDisplayer is null and a manager
        /// exists. It is docked to fill panelFeatures, and the form's mandatory status is seeded
        /// from the manager.
        /// </summary>
        private void PropertySheetB2CCustomer_Load(object sender, EventArgs e)
        {
            if (_isGenericManagement == true)
            {
                if ((_createdGenericDisplayerControlManager != null) && (_createdControlGenericDisplayer == null))
                {
                    _createdControlGenericDisplayer = new ControlGenericDisplayer(_createdGenericDisplayerControlManager);
                    _createdControlGenericDisplayer.Dock = DockStyle.Fill;
                    UpdateMandatoryDataFilled(_createdGenericDisplayerControlManager.IsMandatoryDataFilled);
                    panelFeatures.Controls.Add(_createdControlGenericDisplayer);

                    if (_createdGenericDisplayerControlManager != null)
                    {
                        // The handler is attached in the same guarded block that creates the
                        // displayer, so each load attaches it only when a new displayer is built.
                        _createdGenericDisplayerControlManager.OneValueChanged += new ValueChangedEventHandler(this.GenericDisplayerControlManager_OneValueChanged);
                    }

                    // A customer that is still being created raises its save-required event as
                    // soon as the sheet loads in generic mode.
                    if (this.B2CCustomer.IsObjectCreating == true)
                        this.B2CCustomer.OnSaveRequired(EventArgs.Empty);
                }

            }
        }

        /// <summary>
        /// Loads tab content lazily. Each tab has a _refresh flag. Content is fetched only when
        /// that tab is being selected while its flag is true, and the flag is then cleared, so
        /// returning to the tab does not fetch again until the flag is set back to true. The cursor
        /// shows a wait state during the fetch and is restored at the end.
        /// </summary>
        private void tabControl_Selecting(object sender, TabControlCancelEventArgs e)
        {
            Cursor currentCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            // For the cards tab, only the flag is cleared; nothing is loaded in this handler.
            if ((e.TabPage == tabPageCards) && (_refreshCards == true))
            {
                _refreshCards = false;
            }
            else if ((e.TabPage == tabPageGroups) && (_refreshGroups == true))
            {
                // Each group list is refreshed only if its control is visible for this window. The
                // flag is cleared either way.
                if (IsVisibleControl(AvailableProperties4B2CCustomerWindow.ListOfParents) == true)
                {
                    oneToNRelationB2CCustomerLinksParents.UpdateList();
                }
                if (IsVisibleControl(AvailableProperties4B2CCustomerWindow.ListOfChilds) == true)
                {
                    oneToNRelationB2CCustomerLinksChildren.UpdateList();
                }

                _refreshGroups = false;
            }
            else if ((e.TabPage == tabPageSaleHistory) && (_refreshSaleHistory == true))
            {
                // Each report is built from a short view of the current customer and fetched with
                // _login. With no customer, the viewer is emptied.
                if (this.B2CCustomer != null)
                {
                    controlReportViewerSaleHistory.ReportDocument = B2CCustomerServiceManager.MyInstance.GetSaleHistoryReport(_login, BasicB2CCustomer.BasicB2CCustomerToShortView(this.B2CCustomer));
                }
                else
                {
                    controlReportViewerSaleHistory.ReportDocument = null;
                }

                _refreshSaleHistory = false;
            }
            else if ((e.TabPage == tabPageRideHistory) && (_refreshRideHistory == true))
            {
                if (this.B2CCustomer != null)
                {
                    controlReportViewerRideHistory.ReportDocument = B2CCustomerServiceManager.MyInstance.GetRideHistoryReport(_login, BasicB2CCustomer.BasicB2CCustomerToShortView(this.B2CCustomer));
                }
                else
                {
                    controlReportViewerRideHistory.ReportDocument = null;
                }

                _refreshRideHistory = false;
            }
            else if ((e.TabPage == tabPageOrderHistory) && (_refreshOrderHistory == true))
            {
                if (this.B2CCustomer != null)
                {
                    controlReportViewerOrderHistory.ReportDocument = B2CCustomerServiceManager.MyInstance.GetOrderHistoryReport(_login, BasicB2CCustomer.BasicB2CCustomerToShortView(this.B2CCustomer));
                }
                else
                {
                    controlReportViewerOrderHistory.ReportDocument = null;
                }

                _refreshOrderHistory = false;
            }
            else if ((e.TabPage == tabPageFamily) && (_refreshFamily == true))
            {
                if (this.B2CCustomer != null)
                {
                    // Unlike the other reports, the family report is built from a B2CCustomerView
                    // conversion rather than a short view.
                    controlReportViewerFamily.ReportDocument = B2CCustomerServiceManager.MyInstance.GetFamilyMembersReport(_login, BasicB2CCustomer.BasicB2CCustomerToB2CCustomerView(this.B2CCustomer));
                }
                else
                {
                    controlReportViewerFamily.ReportDocument = null;
                }

                _refreshFamily = false;
            }
            else if ((e.TabPage == tabPageMilesHistory) && (_refreshMilesHistory == true))
            {
                if (this.B2CCustomer != null)
                {
                    // The miles history follows the same pattern as the other history reports.
                    controlReportViewerMilesHistory.ReportDocument = B2CCustomerServiceManager.MyInstance.GetMilesHistoryReport(_login, BasicB2CCustomer.BasicB2CCustomerToShortView(this.B2CCustomer));
                }
                else
                {
                    controlReportViewerMilesHistory.ReportDocument = null;
                }

                _refreshMilesHistory = false;
            }

            this.Cursor = currentCursor;
        }

        /// <summary>
        /// The UI-to-customer handlers below all skip when there is no customer or when generic
        /// management is on, so the controls never write while the generic displayer is in use.
        /// This one writes LastName from textBoxName.
        /// </summary>
        private void textBoxSurname_TextChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.LastName = textBoxName.Text;
        }

        private void textBoxFirstName_TextChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.FirstName = textBoxFirstName.Text;
        }

        private void checkBoxBirthDateUnknown_CheckedChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.BirthDateUnknown = checkBoxBirthDateUnknown.Checked;
            // The picker is disabled while the date is marked unknown. The stored BirthDate is
            // left unchanged.
            dateTimePickerBirthDate.Enabled = (checkBoxBirthDateUnknown.Checked == false);
        }

        private void dateTimePickerBirthDate_ValueChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.BirthDate = dateTimePickerBirthDate.Value;
        }

        private void radioButtonFemale_CheckedChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            // Only the button that becomes checked writes Kind, so switching from Male to Female
            // makes one write. No handler sets Kind back to None.
            if (radioButtonFemale.Checked == true)
                this.B2CCustomer.Kind = B2CCustomerKindEnum.Female;
        }

        private void radioButtonMale_CheckedChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            if (radioButtonMale.Checked == true)
                this.B2CCustomer.Kind = B2CCustomerKindEnum.Male;
        }

        private void textBoxComment_TextChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.Comment = textBoxComment.Text;
        }

        private void textBoxPhone_TextChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.PhoneNumber = textBoxPhone.Text;
        }

        private void textBoxMobilePhone_TextChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.MobilePhoneNumber = textBoxMobilePhone.Text;
        }

        private void textBoxFax_TextChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.FaxNumber = textBoxFax.Text;
        }


        private void textBoxEMail_TextChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.EMail = textBoxEMail.Text;
            // The address is stored whether or not it is valid. The send button is enabled only
            // when the text is non-empty and EMailHelper.IsEmailAddress accepts it.
            buttonSend.Enabled = ((string.IsNullOrEmpty(textBoxEMail.Text) == false) && (EMailHelper.IsEmailAddress(textBoxEMail.Text) == true));
        }

        private void checkBoxMailingAllowed_CheckedChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.MailingAllowed = checkBoxMailingAllowed.Checked;
        }

        private void checkBoxCommercialOffers_CheckedChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.CommercialMailingAllowed = checkBoxCommercialOffers.Checked;
        }

        private void checkBoxThirdPartMailing_CheckedChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.ThirdPartMailingAllowed = checkBoxThirdPartMailing.Checked;
        }

        /// <summary>
        /// Opens a modal photo dialog with the current photo and starts the camera before the
        /// dialog is shown. The camera is stopped after the dialog closes. The cursor waits during
        /// setup, is normal while the dialog is open, and waits again until the end.
        /// </summary>
        private void buttonCapture_Click(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            Cursor currentCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            using (ControlPhoto controlPhoto = new ControlPhoto(this.B2CCustomer.Photo))
            {
                using (SecondaryWindowForm secondaryWindowForm = new SecondaryWindowForm(new PhotoWindowManager()))
                {
                    secondaryWindowForm.UserControl = controlPhoto;
                    // The dialog is given OK, Cancel, Capture and Delete buttons, and no header
                    // text.
                    secondaryWindowForm.Manager.ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.OKCancelCaptureDelete;
                    secondaryWindowForm.Manager.ControlHeader = string.Empty;
                    secondaryWindowForm.StartPosition = FormStartPosition.CenterScreen;
                    secondaryWindowForm.Size = new System.Drawing.Size(630, 407);

                    // The sheet's form owns the dialog when one exists. Otherwise ShowDialog
                    // receives null.
                    Form currentForm = FindForm();
                    if (currentForm != null)
                        secondaryWindowForm.Owner = currentForm;

                    // Creates the dialog's handles before StartCamera is called, so the camera
                    // starts while the dialog is not yet visible.
                    secondaryWindowForm.CreateControl();
                    controlPhoto.StartCamera();

                    this.Cursor = Cursors.Default;
                    DialogResult dialogResult = secondaryWindowForm.ShowDialog(currentForm);

                    this.Cursor = Cursors.WaitCursor;
                    // Processes pending window messages once the dialog has closed, before the
                    // result is applied.
                    System.Windows.Forms.Application.DoEvents();

                    if (dialogResult == DialogResult.OK)
                    {
                        // The customer's photo is replaced only on OK. Cancel or closing the
                        // dialog leaves it unchanged.
                        this.B2CCustomer.Photo = controlPhoto.Photo;
                    }
                }
                // Runs after the dialog is disposed but while controlPhoto is still inside its
                // using block.
                controlPhoto.StopCamera();
            }

            this.Cursor = currentCursor;
        }

        private void textBoxAddress1_TextChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.Address1 = textBoxAddress1.Text;
        }

        private void textBoxAddress2_TextChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.Address2 = textBoxAddress2.Text;
        }

        private void textBoxAddress3_TextChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.Address3 = textBoxAddress3.Text;
        }

        private void textBoxAddress4_TextChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.Address4 = textBoxAddress4.Text;
        }

        private void textBoxZipCode_TextChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.ZipCode = textBoxZipCode.Text;
        }

        private void textBoxTown_TextChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.Town = textBoxTown.Text;
        }

        private void checkBoxBadAddress_CheckedChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement == true)
                return;

            this.B2CCustomer.BadAddress = checkBoxBadAddress.Checked;

            // A bad address disables every address input, including the country, while the stored
            // address values stay as they are. Clearing the check box enables them again.
            textBoxAddress1.Enabled = (checkBoxBadAddress.Checked == false);
            textBoxAddress2.Enabled = (checkBoxBadAddress.Checked == false);
            textBoxAddress3.Enabled = (checkBoxBadAddress.Checked == false);
            textBoxAddress4.Enabled = (checkBoxBadAddress.Checked == false);
            textBoxZipCode.Enabled = (checkBoxBadAddress.Checked == false);
            textBoxTown.Enabled = (checkBoxBadAddress.Checked == false);
            oneToOneRelationCountry.Enabled = (checkBoxBadAddress.Checked == false);
        }

        /// <summary>
        /// Resize and Layout both call the same helper, so the mandatory panel follows either kind
        /// of size change.
        /// </summary>
        private void groupBoxPersonalInformation_Resize(object sender, EventArgs e)
        {
            PresentationLayerHelper.UpdateMandatoryPanelOnResize((Control)sender);
        }

        private void groupBoxPersonalInformation_Layout(object sender, LayoutEventArgs e)
        {
            PresentationLayerHelper.UpdateMandatoryPanelOnResize((Control)sender);
        }
        #endregion

        private void panelPhoto_DragEnter(object sender, DragEventArgs e)
        {
            // Bitmap data and dropped files are both accepted as a copy. Any other data shows the
            // no-drop effect.
            if (e.Data.GetDataPresent(DataFormats.Bitmap) || e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                e.Effect = DragDropEffects.Copy;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }
        }
    }
}

/*
 * Sets the localized captions of the B2C customer property sheet, responds to edits from the
 * generic attribute editor, fits the customer photo into its panel, and handles the card selection
 * button and disposal. LoadMessages asks B2CCustomerServiceManager which fields are mandatory and
 * adds a "* " prefix to their labels. In generic management the personal, contact, mailing and
 * address captions are not set at all. In that mode, edits reported by the generic displayer
 * manager mark the customer as needing a save and pass its mandatory-data state to
 * UpdateMandatoryDataFilled, which updates the relation lists and the base class. Dispose re-adds
 * removed tab pages, then on explicit disposal detaches touch-screen extensions and handlers and
 * releases images, generic editor objects and report viewers before calling the base.
 */
namespace Torvozo.CRMApplication
{
    using System;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;
    using Torvozo.Application;
    using Torvozo.CRMServices;
    using Torvozo.Internationalization;
    using Torvozo.PresentationLayer;
    using Torvozo.Services;
    using TorvoZo.Windows.Forms;
    using CrystalDecisions.CrystalReports.Engine;
    
    internal partial class PropertySheetB2CCustomer : PropertySheetControl
    {
        #region Private

        // Sale my card button Click
        private void cmdSelect_Click(object sender, EventArgs e)
        {
            // A null selection means there is nothing to use, so the handler returns and neither
            // form is closed.
            if (this.oneToNRelationCards.SelectedObjects == null)
            {
                return;
            }

            // With more than one card selected the handler returns without recording a card, so
            // both forms stay open.
            if (this.oneToNRelationCards.SelectedObjects.Length > 1)
            {
                return;
            }

            // A direct cast is used, so a selected object that is not a CardView raises
            // InvalidCastException rather than yielding null. The null check below only covers a
            // null entry in the array.
            CardView myCardView = ((CardView)this.oneToNRelationCards.SelectedObjects[0]);
            if (myCardView != null)
            {
                // Records the chosen card id against _login in the card service. A null entry
                // skips this step, but the dialogs below are still closed with OK.
                CardServiceManager.MyInstance.SetCapturedCardId(_login, myCardView.Id);
            }

            // The hosting form is closed first, then its Owner, both with OK, so whoever opened
            // the owner form also sees OK. The sheet must be hosted in a form that has an Owner,
            // or the Owner access below fails.
            this.ParentForm.DialogResult = DialogResult.OK;
            this.ParentForm.Close();

            this.ParentForm.Owner.DialogResult = DialogResult.OK;
            this.ParentForm.Owner.Close();
        }

        #endregion

        #region Protected
        
        /// <summary>
        /// Every caption comes from FindMessage. Labels for mandatory fields get a "* " prefix. For
        /// example, if Name is mandatory, FindMessage returns "Name" and the colon is ":", the
        /// label reads "* Name:"; otherwise it reads "Name:". Tab titles, card, group and family
        /// captions are set in both modes. The personal block is set only outside generic
        /// management.
        /// </summary>
        private void LoadMessages()
        {
            // The colon is read once from LocalizedText so the punctuation follows the current
            // language and matches on every label.
            string colon = LocalizedText.Colon;

            tabPageFeatures.Text                        = this.FindMessage(LocalizationEnum.Features);
            // The standard and generic features tabs share one caption.
            tabPageGenericFeatures.Text                 = this.FindMessage(LocalizationEnum.Features);
            tabPageGroups.Text                          = this.FindMessage(LocalizationEnum.GroupTab);
            tabPageCards.Text                           = this.FindMessage(LocalizationEnum.Cards);
            tabPageSaleHistory.Text                     = this.FindMessage(LocalizationEnum.SaleHistory);
            tabPageRideHistory.Text                     = this.FindMessage(LocalizationEnum.RideHistory);
            tabPageOrderHistory.Text                    = this.FindMessage(LocalizationEnum.OrderHistory);
            tabPageFamily.Text                          = this.FindMessage(LocalizationEnum.Family);
            tabPageMilesHistory.Text                    = this.FindMessage(LocalizationEnum.MilesHistory);

            // In generic management the controls in this block are left as they are. This matches
            // Dispose, which removes their touch-screen extensions only in the non-generic case.
            if(_isGenericManagement == false)
            {
                // Personal informations
                this.groupBoxPersonalInformation.Text = this.FindMessage(LocalizationEnum.PersonalInformations);

                // Name
                this.massEditionLabelName.Text = 
                    B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Name) ? 
                    "* " + this.FindMessage(LocalizationEnum.Name) + colon : this.FindMessage(LocalizationEnum.Name) + colon;

                // First Name
                this.massEditionLabelFirstName.Text = 
                    B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.FirstName) ? 
                    "* " + this.FindMessage(LocalizationEnum.FirstName) + colon : this.FindMessage(LocalizationEnum.FirstName) + colon;
                
                // Birth date
                this.massEditionLabelBirthDate.Text = 
                    B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.BirthDate) ? 
                    "* " + this.FindMessage(LocalizationEnum.BirthDate) + colon : this.FindMessage(LocalizationEnum.BirthDate) + colon;
                // The same Unknown text is reused further down for the bad-address check box.
                this.checkBoxBirthDateUnknown.Text = this.FindMessage(LocalizationEnum.Unknown);

                // Nationality
                this.massEditionLabelNationality.Text = 
                    B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Nationality) ? 
                    "* " + this.FindMessage(LocalizationEnum.Nationality) + colon : this.FindMessage(LocalizationEnum.Nationality) + colon;

                // Kind
                this.massEditionLabelKind.Text = 
                    B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Kind) ? 
                    "* " + this.FindMessage(LocalizationEnum.Kind) + colon : this.FindMessage(LocalizationEnum.Kind) + colon;

                // Female
                this.radioButtonFemale.Text = this.FindMessage(LocalizationEnum.Female);

                // Male
                this.radioButtonMale.Text = this.FindMessage(LocalizationEnum.Male);

                // Heading
                this.massEditionLabelHeading.Text = 
                    B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Heading) ? 
                    "* " + this.FindMessage(LocalizationEnum.Heading) + colon : this.FindMessage(LocalizationEnum.Heading) + colon;

                // Contact informations
                this.groupBoxContactInformation.Text = this.FindMessage(LocalizationEnum.ContactInformations);

                // Phone
                this.massEditionLabelPhone.Text = 
                    B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Phone) ? 
                    "* " + this.FindMessage(LocalizationEnum.Phone) + colon : this.FindMessage(LocalizationEnum.Phone) + colon;

                // MobilePhone
                this.massEditionLabelMobilePhone.Text = 
                    B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.MobilePhone) ? 
                    "* " + this.FindMessage(LocalizationEnum.MobilePhone) + colon : this.FindMessage(LocalizationEnum.MobilePhone) + colon;

                // Fax
                this.massEditionLabelFax.Text = 
                    B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Fax) ? 
                    "* " + this.FindMessage(LocalizationEnum.Fax) + colon : this.FindMessage(LocalizationEnum.Fax) + colon;

                
                // EMail
                this.massEditionLabelEMail.Text = 
                    B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.EMail) ? 
                    "* " + this.FindMessage(LocalizationEnum.EMail) + colon : this.FindMessage(LocalizationEnum.EMail) + colon;
                
                // Mailing informations
                this.groupBoxMailing.Text = this.FindMessage(LocalizationEnum.Mailing);

                // Authorized description
                this.massEditionLabelMailingAllowed.Text = this.FindMessage(LocalizationEnum.Authorized) + colon;

                // Authorized
                this.checkBoxMailingAllowed.Text = this.FindMessage(LocalizationEnum.NewsLetter);

                // Commercial offers
                this.checkBoxCommercialOffers.Text = this.FindMessage(LocalizationEnum.CommercialOffers);

                // Third part mailing
                this.checkBoxThirdPartMailing.Text = this.FindMessage(LocalizationEnum.ThidPart);

                //Photo
                this.groupBoxPhoto.Text = 
                    B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Photo) ? 
                    "* " + this.FindMessage(LocalizationEnum.Photo) + colon : this.FindMessage(LocalizationEnum.Photo) + colon;

                // General informations
                this.groupBoxGeneralInformation.Text = this.FindMessage(LocalizationEnum.GeneralInformations);               
                
                // B2B Customer
                this.massEditionLabelB2BCustomer.Text = this.FindMessage(LocalizationEnum.B2BCustomer) + colon;
                
                // Customer Type
                this.massEditionLabelB2CType.Text = 
                    B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.CustomerType) ? 
                    "* " + this.FindMessage(LocalizationEnum.B2CType) + colon : this.FindMessage(LocalizationEnum.B2CType) + colon;
                  
                // Internal Reference
                this.massEditionLabelInternalRef.Text = this.FindMessage(LocalizationEnum.InternalRef) + colon;

                // External Reference
                this.massEditionLabelExternalRef.Text = this.FindMessage(LocalizationEnum.ExternalRef) + colon;

                // Comment
                this.massEditionLabelComment.Text = this.FindMessage(LocalizationEnum.Comment) + colon;

                //Clears Adress Group label
                this.groupBoxAddress.Text = string.Empty;

                // Address
                if (B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Address1)
                    || B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Address2)
                    || B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Address3)
                    || B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Address4))
                {
                    // One label covers all four address text boxes, so it is marked mandatory when
                    // any one of the four address lines is mandatory.
                    this.massEditionLabelAddress.Text = "* " + this.FindMessage(LocalizationEnum.Address) + colon;
                }
                else
                {
                    this.massEditionLabelAddress.Text = this.FindMessage(LocalizationEnum.Address) + colon;
                }

                // BadAddress description
                this.checkBoxBadAddress.Text = this.FindMessage(LocalizationEnum.Unknown);

                // ZipCode
                this.massEditionLabelZipCode.Text = 
                    B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.ZipCode) ? 
                    "* " + this.FindMessage(LocalizationEnum.ZipCode) + colon : this.FindMessage(LocalizationEnum.ZipCode) + colon;

                // Town
                this.massEditionLabelTown.Text = 
                    B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Town) ? 
                    "* " + this.FindMessage(LocalizationEnum.Town) + colon : this.FindMessage(LocalizationEnum.Town) + colon;

                // Country
                this.massEditionLabelCountry.Text = 
                    B2CCustomerServiceManager.MyInstance.IsMandatoryField(B2CMandatoryFieldsEnum.Country) ? 
                    "* " + this.FindMessage(LocalizationEnum.Country) + colon : this.FindMessage(LocalizationEnum.Country) + colon;

            }
            // Another way to manage cards is allowed.
            // Only one card allowed.
            this.radioButtonOneCard.Text          = this.FindMessage(LocalizationEnum.OneCardAllowed);
            // Several cards allowed.
            this.radioButtonSeveralCards.Text     = this.FindMessage(LocalizationEnum.SeveralCardsAllowed);
            // This is the caption of the button whose click is handled by cmdSelect_Click above.
            this.cmdSelect.Text = this.FindMessage(LocalizationEnum.UseCard);

            // Group parent and child labels are localized in both modes, since the link lists are
            // used in generic management as well.
            this.labelGroupParents.Text = this.FindMessage(LocalizationEnum.GroupParents) + colon;
            this.labelGroupChildren.Text = this.FindMessage(LocalizationEnum.GroupChildren) + colon;

            // Family tab captions are set in both modes, alongside the family report viewer that
            // Dispose handles in both modes.
            this.massEditionLabelFamily.Text = this.FindMessage(LocalizationEnum.Family) + colon;              
            this.massEditionLabelStatus.Text = this.FindMessage(LocalizationEnum.Status) + colon;              
            this.checkBoxFamilyHead.Text = this.FindMessage(LocalizationEnum.FamilyHead);              
            this.massEditionLabelFiliationBond.Text = this.FindMessage(LocalizationEnum.FiliationBond) + colon;              
        }

        /// <summary>
        /// Handles OneValueChanged from _createdGenericDisplayerControlManager; Dispose
        /// unsubscribes it before disposing that manager. The handler acts only when a customer is
        /// loaded and the sheet is in generic management.
        /// </summary>
        private void GenericDisplayerControlManager_OneValueChanged(
            object sender, 
            ValueChangedEventArgs e)
        {
            if (this.B2CCustomer != null && _isGenericManagement)
            {
                // Any edit in the generic editor marks the customer as needing a save, even when
                // the mandatory-data check below is skipped.
                this.B2CCustomer.OnSaveRequired(EventArgs.Empty);

                // If there's at least one attribute, then we have to check to know if all mandatory data
                // are set.
                if (this.B2CCustomer.GenericAttributeTypes != null && this.B2CCustomer.GenericAttributeTypes.Count > 0)
                {
                    // The mandatory state is recomputed only when the customer has generic
                    // attribute types. With none, the previously set state is kept.
                    this.UpdateMandatoryDataFilled(_createdGenericDisplayerControlManager.IsMandatoryDataFilled);
                }
            }
        }

        /// <summary>
        /// Fits the photo into panelPhoto while keeping its aspect ratio. The previous background
        /// image is disposed first because it is about to be replaced. The caller's photo is only
        /// drawn into a new bitmap, so the caller keeps ownership of it.
        /// </summary>
        private void UpdatePanelPhoto(Image photo)
        {
            if (this.panelPhoto.BackgroundImage != null)
            {
                this.panelPhoto.BackgroundImage.Dispose();
            }

            if (photo != null)
            {
                int height = 0;
                int width = 0;

                // Landscape photo: the width fills the panel and the height is scaled. For a
                // 400x200 photo in a 100x120 panel, the height is 200*100/400 = 50, which fits. In
                // a 100x40 panel, 50 exceeds 40, so the width becomes 100*40/50 = 80 and the
                // height 40.
                if (photo.Width > photo.Height)
                {
                    width = this.panelPhoto.Width;
                    height = ((photo.Height * this.panelPhoto.Width) / photo.Width);
                    if (height > panelPhoto.Height)
                    {
                        width = (width * this.panelPhoto.Height) / height;
                        height = panelPhoto.Height;
                    }
                }
                else
                {
                    // Portrait or square photo: the height fills the panel and the width is
                    // scaled. For a 300x600 photo in a 100x120 panel, the width is 300*120/600 =
                    // 60. Integer division truncates, so results can be up to one pixel short.
                    height = this.panelPhoto.Height;
                    width = ((photo.Width * this.panelPhoto.Height) / photo.Height);
                    if (width > panelPhoto.Width)
                    {
                        height = (height * this.panelPhoto.Width) / width;
                        width = panelPhoto.Width;
                    }

                }

                // The bitmap has the computed size, and bilinear interpolation smooths the
                // downscaling. The panel then holds this bitmap until the next call or Dispose
                // releases it.
                Bitmap bitmap = new Bitmap(width, height);
                Graphics graphic = Graphics.FromImage(bitmap);
                graphic.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBilinear;
                graphic.DrawImage(photo, 0, 0, width, height);
                this.panelPhoto.BackgroundImage = bitmap;
            }
            else
            {
                // A null photo clears the panel; the old image has already been disposed above.
                this.panelPhoto.BackgroundImage = null;
            }
        }
        /// <summary>
        /// Passes each visible relation list a flag that is true when mandatory data is missing.
        /// For the two group lists the flag is also true when their property is not enabled, while
        /// the cards list looks only at mandatory data. Hidden lists are left untouched. The base
        /// class is always told the new state.
        /// </summary>
        private void UpdateMandatoryDataFilled(bool isMandatoryDataFilled)
        {
            if (this.IsVisibleControl(AvailableProperties4B2CCustomerWindow.Groups))
            {
                this.oneToNRelationB2CCustomerLinksParents.UpdateActions(!isMandatoryDataFilled || !this.IsEnabledControl(AvailableProperties4B2CCustomerWindow.Groups));
            }

            if (this.IsVisibleControl(AvailableProperties4B2CCustomerWindow.GroupsOfGroup))
            {
                this.oneToNRelationB2CCustomerLinksChildren.UpdateActions(!isMandatoryDataFilled || !this.IsEnabledControl(AvailableProperties4B2CCustomerWindow.GroupsOfGroup));
            }

            if (this.IsVisibleControl(AvailableProperties4B2CCustomerWindow.Cards))
            {
                this.oneToNRelationCards.UpdateActions(!isMandatoryDataFilled);
            }

            base.SetMandatoryDataFilled(isMandatoryDataFilled);
        }
        /// <summary>
        /// Re-adds a tab page that was taken out of the tab control. Null pages and pages already
        /// present are skipped. Any exception is swallowed so Dispose continues with the remaining
        /// pages.
        /// </summary>
        private void SafeRestoreTabPage(TabPage page)
        {
            try
            {
                if (page != null && !this.tabControl.TabPages.Contains(page))
                {
                    this.tabControl.TabPages.Add(page);
                }
            }
            catch { }
        }
        /// <summary>
        /// Only a viewer that still holds a ReportDocument is processed here. The document is
        /// detached before the viewer is disposed. Each step has its own try, so a failure while
        /// clearing the document does not prevent the dispose.
        /// </summary>
        private void DisposeReportViewer(ReportViewerControl reportViewer)
        {
            if (reportViewer.ReportDocument != null)
            {
                try
                {
                    reportViewer.ReportDocument = null;
                }
                catch { }

                try
                {
                    reportViewer.Dispose();
                }
                catch { }
            }
        }
        /// <summary>
        /// Tab pages are restored before the disposing check, so this step also runs during
        /// finalization.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Restore every tab page that could have been removed before disposing,
            // so that all of them are disposed together with the tab control.
            this.SafeRestoreTabPage(this.tabPageCards);
            this.SafeRestoreTabPage(this.tabPageFamily);
            this.SafeRestoreTabPage(this.tabPageFeatures);
            this.SafeRestoreTabPage(this.tabPageGenericFeatures);
            this.SafeRestoreTabPage(this.tabPageGroups);
            this.SafeRestoreTabPage(this.tabPageMilesHistory);
            this.SafeRestoreTabPage(this.tabPageOrderHistory);
            this.SafeRestoreTabPage(this.tabPageRideHistory);
            this.SafeRestoreTabPage(this.tabPageSaleHistory);

            #region Standard code generated by the .NET Framework

            // Managed resources, event handlers and touch-screen extensions are released only on
            // an explicit Dispose, not from the finalizer.
            if (disposing)
            {
                #region Personal informations

                // The extensions removed match the mode: the personal and contact fields and cards
                // list outside generic management, the group link lists inside it. Report viewers
                // are handled in both cases below.
                if (this._isGenericManagement == false)
                {
                    TouchScreenExtension.Remove(this.dateTimePickerBirthDate);
                    TouchScreenExtension.Remove(this.oneToOneRelationB2BCustomer);
                    TouchScreenExtension.Remove(this.oneToOneRelationB2CCustomerType);
                    TouchScreenExtension.Remove(this.oneToOneRelationCountry);
                    TouchScreenExtension.Remove(this.oneToOneRelationHeading);
                    TouchScreenExtension.Remove(this.oneToOneRelationNationality);
                    TouchScreenExtension.Remove(this.textBoxComment);
                    TouchScreenExtension.Remove(this.textBoxAddress1);
                    TouchScreenExtension.Remove(this.textBoxAddress2);
                    TouchScreenExtension.Remove(this.textBoxAddress3);
                    TouchScreenExtension.Remove(this.textBoxAddress4);
                    TouchScreenExtension.Remove(this.textBoxEMail);
                    TouchScreenExtension.Remove(this.textBoxExternalRef); 
                    TouchScreenExtension.Remove(this.textBoxFax);
                    TouchScreenExtension.Remove(this.textBoxFirstName);
                    TouchScreenExtension.Remove(this.textBoxInternalRef);
                    TouchScreenExtension.Remove(this.textBoxMobilePhone);
                    TouchScreenExtension.Remove(this.textBoxName);
                    TouchScreenExtension.Remove(this.textBoxPhone);
                    TouchScreenExtension.Remove(this.textBoxTown);
                    TouchScreenExtension.Remove(this.textBoxZipCode);
                    TouchScreenExtension.Remove(this.oneToOneRelationFamily);
                    TouchScreenExtension.Remove(this.oneToOneRelationFiliationBond);
                    TouchScreenExtension.Remove(this.oneToNRelationCards);

                    // No way to update it
                    this.oneToNRelationCards.UseTouchScreenExtension = false;
                }
                else
                {
                    TouchScreenExtension.Remove(this.oneToNRelationB2CCustomerLinksParents);
                    TouchScreenExtension.Remove(this.oneToNRelationB2CCustomerLinksChildren);
                }

                TouchScreenExtension.Remove(this.controlReportViewerFamily);
                TouchScreenExtension.Remove(this.controlReportViewerMilesHistory);
                TouchScreenExtension.Remove(this.controlReportViewerOrderHistory);
                TouchScreenExtension.Remove(this.controlReportViewerRideHistory);
                TouchScreenExtension.Remove(this.controlReportViewerSaleHistory);

                // The captured photo is disposed and cleared so no later code can use a disposed
                // image.
                if (this._photoCaptureImage != null)
                {
                    this._photoCaptureImage.Dispose();
                    this._photoCaptureImage = null;
                }

                // Releases the bitmap created by UpdatePanelPhoto, which the panel owns.
                if (this.panelPhoto.BackgroundImage != null)
                {
                    this.panelPhoto.BackgroundImage.Dispose();
                    this.panelPhoto.BackgroundImage = null;
                }

                #endregion

                // Removing with a new delegate works because delegates compare equal when target
                // and method match. The parent form handler is detached only if a parent form was
                // recorded.
                this.ParentChanged -= new EventHandler(PropertySheetB2CCustomer_ParentChanged);
                if (_parentForm != null)
                {
                    _parentForm.FormClosing -= new FormClosingEventHandler(ParentForm_FormClosing);
                }
                this.oneToNRelationCards.AddClicked -= new EventHandler(oneToNRelationCards_AddClicked);
                this.oneToNRelationCards.DeleteClicked -= new EventHandler(oneToNRelationCards_DeleteClicked);

                #region Generic features

                // The generic displayer control is disposed and cleared before its manager.
                if (this._createdControlGenericDisplayer != null)
                {
                    this._createdControlGenericDisplayer.Dispose();
                    this._createdControlGenericDisplayer = null;
                }

                // The handler is detached before the manager is disposed, so no further
                // OneValueChanged reaches this sheet while it is torn down.
                if (this._createdGenericDisplayerControlManager != null)
                {
                    this._createdGenericDisplayerControlManager.OneValueChanged -=
                        new ValueChangedEventHandler(GenericDisplayerControlManager_OneValueChanged);
                    this._createdGenericDisplayerControlManager.Dispose();
                    this._createdGenericDisplayerControlManager = null;
                }

                #endregion

                // Each history and family report viewer has its report document released and is
                // then disposed.
                this.DisposeReportViewer(this.controlReportViewerSaleHistory);
                this.DisposeReportViewer(this.controlReportViewerRideHistory);
                this.DisposeReportViewer(this.controlReportViewerOrderHistory);
                this.DisposeReportViewer(this.controlReportViewerFamily);
                this.DisposeReportViewer(this.controlReportViewerMilesHistory);

                // Detaches from the customer's PropertyChanged so the customer object no longer
                // calls back into this disposed sheet.
                if (this.B2CCustomer != null)
                {
                    this.B2CCustomer.PropertyChanged -= new System.ComponentModel.PropertyChangedEventHandler(B2CCustomer_PropertyChanged);
                }

                // The designer's components container is disposed last among the managed
                // resources.
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }

            // The base class is disposed after this class's own cleanup, in both the explicit and
            // the finalizer path.
            base.Dispose(disposing);
           
            // On an explicit Dispose, a full collection is forced and pending finalizers are waited for, so objects
            // released above are finalized before Dispose returns. This blocks the calling thread.
            if (disposing)
            {
                System.GC.Collect();
                System.GC.WaitForPendingFinalizers();
            }

            #endregion
        }
        
        #endregion
    }
}

/*
 * Binds one Order to the controls of a modal property sheet and writes each control edit straight
 * back to that order. During binding the rights returned by OrderServiceManager are turned into
 * flags that decide which controls are enabled or visible, and a touch-screen right decides
 * whether input pads are attached to the controls or removed from them. The customer and
 * delivery-contact handlers open secondary windows through PresentationLayerHelper and then
 * re-raise change notifications so dependent displays refresh. The edit-operations button saves
 * the bound objects, submits the order as a captured order, and on success closes this dialog
 * together with its owner form. The rights flags, _firstPresentation and _orderOperationsAreLoaded
 * are shared between binding, the load handler and the button handlers.
 */
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Helpers;
using Torvozo.Internationalization;
using Torvozo.AddOnCGL;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Resources;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;
using TorvoZo.Windows.Forms.CrystalReportControls;
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// This type implements a property sheet that displays all properties of the <see cref="Order"/> class.
    /// </summary>
    internal partial class PropertySheetOrder : Torvozo.Application.PropertySheetControl
    {
        /// <summary>
        /// This method is used by the framework to bind all properties that belong to the entity, which is associated to the control.
        /// </summary>
        protected override void BindProperties()
        {
            // Binding runs only while no Order is held yet, so a second call after a successful
            // bind changes nothing; everything below assumes boundObjects holds orders.
            if (WorkingObject == null || !(WorkingObject is Order))
            {
				// With exactly one bound order the sheet edits that object itself and evaluates
				// the user's rights against it; any other count takes the else branch.
				if (boundObjects.Count == 1)
				{
					WorkingObject = (IStorableObject)boundObjects[0];
                    OrderView workingOrder = Order.OrderToOrderView((Order)WorkingObject);
                    ValidationView validationViewFunction = null;
                    // IsRightEnabled turns a missing answer into the given default: a null
                    // ModifyOperations result counts as granted, while the conformity and
                    // reporting rights below default to denied.
                    _modifyOperationsRight = IsRightEnabled(OrderServiceManager.MyInstance.GetOrderRight(_login, workingOrder, OrderFunctionEnum.ModifyOperations), true);
                    // The GuestData result is only combined with other conditions below; a null
                    // result counts as allowed there, just as in IsRightEnabled with a true
                    // default.
                    validationViewFunction = OrderServiceManager.MyInstance.GetOrderRight(_login, workingOrder, OrderFunctionEnum.GuestData);
                    // The B2C customer can be picked only while the order has none yet; for
                    // example an order with B2CCustomerId "C1" gives false even for a user with
                    // every right, and so does a read-only sheet. The delivery-contact flag
                    // follows the same rule on DeliveryContactId.
                    _modifyB2cCustomerIsAllowed = !_isReadOnly && _modifyOperationsRight && (validationViewFunction == null || validationViewFunction.Value) && workingOrder != null && string.IsNullOrEmpty(workingOrder.B2CCustomerId);
                    _modifyDeliveryContactIsAllowed = !_isReadOnly && _modifyOperationsRight && (validationViewFunction == null || validationViewFunction.Value) && workingOrder != null && string.IsNullOrEmpty(workingOrder.DeliveryContactId);
                    _conformityChangeRight = IsRightEnabled(OrderServiceManager.MyInstance.GetOrderRight(_login, workingOrder, OrderFunctionEnum.ModifyConformity), false);
                    _checkingRight = IsRightEnabled(OrderServiceManager.MyInstance.GetOrderRight(_login, workingOrder, OrderFunctionEnum.Reporting), false);
                    // The grid splitter and, in SetMandatoriesDataFilled, the browser panel are
                    // both shown only with the reporting right.
                    splitterGrid.Visible = _checkingRight;
                }
				else 
				{
					// With several bound orders the sheet works on the result of Clone() of the
					// first one, and both customer-selection flags are forced off.
					Order otherOrder = (Order)boundObjects[0];
					WorkingObject = (IStorableObject)otherOrder.Clone();

                    _modifyB2cCustomerIsAllowed = false;
                    _modifyDeliveryContactIsAllowed = false;
                }
                // Order is the typed handle that every event handler below reads and writes; it is
                // set here from WorkingObject in both branches.
                Order = (Order)WorkingObject;
                ValidationView touchScreenRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
                // A null touch-screen right counts as granted, so pads are attached unless the
                // service explicitly returns false. Date pickers get the date-time pad, text boxes
                // the keyboard pad, and the relation controls, the report viewer and the tree view
                // their own pads.
                if ((touchScreenRight == null || touchScreenRight.Value) == true)
                {
                    // add the input pad for all relevent controls if requested by right
                    dateTimePickerDeliveryDate.Add(PresentationLayerHelper.PadDateTime);
                    dateTimePickerExpiryDate.Add(PresentationLayerHelper.PadDateTime);
                    dateTimePickerOrderDate.Add(PresentationLayerHelper.PadDateTime);
                    oneToOneRelationB2BCustomer.Add();
                    oneToOneRelationCountry.Add();
                    oneToOneRelationLocation.Add();
                    oneToOneRelationRejectionReason.Add();
                    oneToOneRelationSource.Add();
                    textBoxAddress1.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxAddress2.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxAddress3.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxAddress4.Add(PresentationLayerHelper.PadKeyboard);
                    oneToOneB2CCustomer.Add();
                    textBoxComment.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxExternalRef.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxIssuingDate.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxOrderId.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxRegistrationDate.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxStatus.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxTown.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxVoucher.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxZipCode.Add(PresentationLayerHelper.PadKeyboard);
                    oneToOneRelationDeliveryContact.Add();
                    oneToOneRelationDeliveryMode.Add();
                    reportViewer.Add();
                    // The tree-view pad is created once and kept in _padTreeView, so later binds
                    // reuse the same instance instead of creating a new one.
                    if (_padTreeView == null)
                    {
                        _padTreeView = new TreeViewPad();
			            _padTreeView.CustomLocation = true;
                    }
                    treeViewItems.Add(_padTreeView);
				}
				else
				{
                    // Without the touch-screen right every pad is detached again, so switching the
                    // right off between binds leaves no pads behind.
                    dateTimePickerDeliveryDate.Remove();
                    dateTimePickerExpiryDate.Remove();
                    dateTimePickerOrderDate.Remove();
                    oneToOneRelationB2BCustomer.Remove();
                    oneToOneRelationCountry.Remove();
                    oneToOneRelationLocation.Remove();
                    oneToOneRelationRejectionReason.Remove();
                    oneToOneRelationSource.Remove();
                    textBoxAddress1.Remove();
                    textBoxAddress2.Remove();
                    textBoxAddress3.Remove();
                    textBoxAddress4.Remove();
                    oneToOneB2CCustomer.Remove();
                    textBoxComment.Remove();
                    textBoxExternalRef.Remove();
                    textBoxIssuingDate.Remove();
                    textBoxOrderId.Remove();
                    textBoxRegistrationDate.Remove();
                    textBoxStatus.Remove();
                    textBoxTown.Remove();
                    textBoxVoucher.Remove();
                    textBoxZipCode.Remove();
                    oneToOneRelationDeliveryContact.Remove();
                    oneToOneRelationDeliveryMode.Remove();
                    reportViewer.Remove();
                    treeViewItems.Remove();
				}

                // Only the B2C customer picker depends on the computed flag; the B2B customer
                // picker is always disabled and the voucher field always enabled, whatever the
                // rights.
                massEditionLabelB2CCustomer.Enabled = _modifyB2cCustomerIsAllowed;
                oneToOneB2CCustomer.Enabled = _modifyB2cCustomerIsAllowed;

                massEditionLabelB2BCustomer.Enabled = false;
                oneToOneRelationB2BCustomer.Enabled = false;
                massEditionLabelVoucher.Enabled = true;
                textBoxVoucher.Enabled = true;

                // Issuing-date visibility follows the status: Cancelled hides it, Delivered and
                // Submitted show it, and any other status leaves it as it was.
                if (Order != null)
                {
                    switch (Order.Status)
                    {
                        case OrderStatusEnum.Cancelled:
                            massEditionLabelIssuingDate.Visible = false;
                            textBoxIssuingDate.Visible = false;    
                            break;
                        case OrderStatusEnum.Delivered:
                        case OrderStatusEnum.Submitted:
                            massEditionLabelIssuingDate.Visible = true;
                            textBoxIssuingDate.Visible = true;
                            break;
                    }
                }
            }
		}

        /// <summary>
        /// Returns the right's Value, or defaultValue when the service gave no answer; for example
        /// null with defaultValue true gives true, and a view whose Value is false gives false.
        /// </summary>
        private bool IsRightEnabled(ValidationView validationView, bool defaultValue)
        {
            if (validationView == null)
                return defaultValue;
            return validationView.Value;
        }

		/// <summary>
		/// The property sheet always asks to be shown as a modal dialog.
		/// </summary>
		public override bool ShowAsModalDialog
		{
			get 
			{ 
				return true; 
			}
		}

        /// <summary>
        /// Reports the read-only state that also gates the customer and delivery-contact flags
        /// during binding.
        /// </summary>
        public override bool IsReadOnly
        {
            get
            {
                return _isReadOnly;
            }
        }

        private void SetMandatoriesDataFilled()
        {
            // A selection counts as made only when the picker holds a OneToOneRelationStruct; any
            // other object or null counts as no customer.
            bool oneToOneB2CSelected = oneToOneB2CCustomer.SelectedObject is OneToOneRelationStruct;

            // Editing operations needs both the ModifyOperations right and a chosen B2C customer,
            // and the same selection state is passed on as the mandatory-data indicator.
            buttonEditOperations.Enabled = _modifyOperationsRight && oneToOneB2CSelected;
            SetMandatoryDataFilled(oneToOneB2CSelected);
            // The generic conformity button is always hidden; the checked, unchecked, invalid and
            // blocked buttons and their separator appear only with the conformity-change right.
            buttonSetConformity.Visible = false;
            buttonSetConformityChecked.Visible = _conformityChangeRight;
            buttonSetConformityUnChecked.Visible = _conformityChangeRight;
            buttonSetConformityInvalid.Visible = _conformityChangeRight;
            toolStripConformitySeparator.Visible = _conformityChangeRight;
            buttonSetConformityBlocked.Visible = _conformityChangeRight;
            panelBrowser.Visible = _checkingRight;

        }

        #region Event Handler

        /// <summary>
        /// On the first load the tab is chosen: with a pickable customer the features tab opens and
        /// focus goes to the customer picker, otherwise the operations tab opens.
        /// </summary>
        private void PropertySheetOrder_Load(object sender, EventArgs e)
		{
            if (Order != null && _firstPresentation)
            {
                if (_modifyB2cCustomerIsAllowed)
                {
                    tabControl.SelectedTab = tabPageFeatures;
                    oneToOneB2CCustomer.Select();
                    oneToOneB2CCustomer.Focus();
                }
                else
                {
                    tabControl.SelectedTab = tabPageOperations;
                }
            }
            // This test reads _firstPresentation before it is cleared below, so it never runs on
            // the first load; on later loads it reloads the operations once they are not marked
            // loaded and locks the customer picker.
            if (_firstPresentation == false && !_orderOperationsAreLoaded)
            {
                UpdateOrderOperations();
                massEditionLabelB2CCustomer.Enabled = false;
                oneToOneB2CCustomer.Enabled = false;
            }
            _firstPresentation = false;
        }

		/// <summary>
		/// Lets the user pick a B2C customer from an object pad shown as a secondary window, using
		/// a wait cursor that is restored after the pad is disposed.
		/// </summary>
		private void oneToOneB2CCustomer_BrowseButtonClicked(object sender, EventArgs e)
		{
			if (Order == null)
			{
				return;
			}

            Cursor previousCursor = Cursor;
			Cursor = Cursors.WaitCursor;
            using (Torvozo.Application.ObjectPadWindowManager objectPad = new B2CCustomerObjectPadWindowManager(_login, false))
            {
                
                PresentationLayerHelper.OnSecondaryWindowRequired(FindForm(), new SecondaryWindowEventArgs(objectPad, null));
                if (objectPad.DialogResult == DialogResult.OK)
                {
                    // Only a confirmed pad with exactly one selected id changes the order; zero or
                    // several ids leave B2CCustomerId untouched.
                    if (objectPad.SelectedIds != null && objectPad.SelectedIds.Length == 1)
                    {
                        Order.B2CCustomerId = (string)objectPad.SelectedIds[0];
                    }
                }
            }
			Cursor = previousCursor;
		}

        /// <summary>
        /// Opens the current B2C customer for editing through EditB2CCustomer, which keeps its own
        /// cursor handling nested inside this one.
        /// </summary>
        private void oneToOneB2CCustomer_EditButtonClicked(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }

            Cursor previousCursor = Cursor;
            Cursor = Cursors.WaitCursor;
            EditB2CCustomer(Order.B2CCustomerId);
            Cursor = previousCursor;
        }

        /// <summary>
        /// Shared by both customer and delivery-contact edit buttons: it loads the full customer
        /// view, shows its property sheet, and afterwards refreshes everything that displays that
        /// customer.
        /// </summary>
        private void EditB2CCustomer(string id)
        {
            if (Order == null)
            {
                return;
            }
            // An empty id means nothing is selected, so no window is opened.
            if (string.IsNullOrEmpty(id))
            {
                return;
            }

            Cursor previousCursor = Cursor;
            Cursor = Cursors.WaitCursor;
            B2CCustomerView customer = (B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(_login, id);
            if (customer != null)
            {
                // The default cursor is shown while the customer sheet is open and the wait cursor
                // comes back for the refresh work; a null view skips both the window and the
                // refresh.
                Cursor = Cursors.Default;
                using (B2CCustomerPropertySheetWindowManager b2cCustomerWindowManager = new B2CCustomerPropertySheetWindowManager(_login, customer, false, false))
                {
                    PresentationLayerHelper.OnSecondaryWindowRequired(FindForm(), new SecondaryWindowEventArgs(b2cCustomerWindowManager, null));
                }
                // The edited customer may be the order's customer, its delivery contact, or both,
                // so each is checked on its own and its change notification raised again to redraw
                // the display.
                Cursor = Cursors.WaitCursor;

                // evaluate if the selected object is still actual
                if (id == Order.B2CCustomerId)
                {
                    Order_PropertyChanged(Order, new System.ComponentModel.PropertyChangedEventArgs("B2CCustomerId"));
                }
                if (id == Order.DeliveryContactId)
                {
                    Order_PropertyChanged(Order, new System.ComponentModel.PropertyChangedEventArgs("DeliveryContactId"));
                }

                // evaluate if the selected object is still actual for each item
                foreach (TreeNode node in _flatNodes)
                {
                    // Every tree node whose customer id equals the edited id is refreshed, so an
                    // item showing that customer picks up the changes.
                    if (GetNodeB2CCustomerId(node) == id)
                    {
                        RefreshNode(node);
                    }
                }
            }

            Cursor = previousCursor;
        }

        /// <summary>
        /// Copies the picker's selection into the order: a ShortView gives its Id, anything else
        /// clears B2CCustomerId. The order is written only when the value differs.
        /// </summary>
        private void oneToOneB2CCustomer_SelectedObjectChanged(object sender, EventArgs e)
	    {
		    if (oneToOneB2CCustomer.SelectedObject is OneToOneRelationStruct)
		    {
			    OneToOneRelationStruct selectedCustomer = (OneToOneRelationStruct)oneToOneB2CCustomer.SelectedObject;
			    if (selectedCustomer.RelatedObject is ShortView)
			    {
				    ShortView customer = (ShortView)selectedCustomer.RelatedObject;
				    if (Order.B2CCustomerId != customer.Id)
				    {
					    Order.B2CCustomerId = customer.Id;
				    }
			    }
			    else
			    {
				    if (Order.B2CCustomerId != null)
				    {
					    Order.B2CCustomerId = null;
				    }
			    }
		    }
		    else
		    {
			    if (Order.B2CCustomerId != null)
			    {
				    Order.B2CCustomerId = null;
			    }
		    }

            // After the customer changes, the B2B customer list is updated and the edit-operations
            // button re-evaluated, because that button depends on a customer being selected.
            UpdateB2BCustomerList();

            SetMandatoriesDataFilled();
	    }

        /// <summary>
        /// Edits the delivery contact with the same routine used for the B2C customer, since both
        /// ids refer to B2C customers.
        /// </summary>
        private void oneToOneRelationDeliveryContact_EditButtonClicked(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }

            Cursor previousCursor = Cursor;
            Cursor = Cursors.WaitCursor;
            EditB2CCustomer(Order.DeliveryContactId);
            Cursor = previousCursor;
        }

        /// <summary>
        /// Picks the delivery contact from the same B2C customer object pad; as with the customer,
        /// only a single confirmed selection is applied.
        /// </summary>
        private void oneToOneRelationDeliveryContact_BrowseButtonClicked(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }

            Cursor previousCursor = Cursor;
            Cursor = Cursors.WaitCursor;
            using (Torvozo.Application.ObjectPadWindowManager objectPad = new B2CCustomerObjectPadWindowManager(_login, false))
            {

                PresentationLayerHelper.OnSecondaryWindowRequired(FindForm(), new SecondaryWindowEventArgs(objectPad, null));
                if (objectPad.DialogResult == DialogResult.OK)
                {
                    if (objectPad.SelectedIds != null && objectPad.SelectedIds.Length == 1)
                    {
                        Order.DeliveryContactId = (string)objectPad.SelectedIds[0];
                    }
                }
            }
            Cursor = previousCursor;
        }

        /// <summary>
        /// Keeps DeliveryContactId in step with the picker in the same way as the customer picker,
        /// but without updating other lists or buttons.
        /// </summary>
        private void oneToOneRelationDeliveryContact_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (oneToOneRelationDeliveryContact.SelectedObject is OneToOneRelationStruct)
            {
                OneToOneRelationStruct selectedContact = (OneToOneRelationStruct)oneToOneRelationDeliveryContact.SelectedObject;
                if (selectedContact.RelatedObject is ShortView)
                {
                    ShortView contact = (ShortView)selectedContact.RelatedObject;
                    if (Order.DeliveryContactId != contact.Id)
                    {
                        Order.DeliveryContactId = contact.Id;
                    }
                }
                else
                {
                    if (Order.DeliveryContactId != null)
                    {
                        Order.DeliveryContactId = null;
                    }
                }
            }
            else
            {
                if (Order.DeliveryContactId != null)
                {
                    Order.DeliveryContactId = null;
                }
            }
        }

        /// <summary>
        /// Each text change is copied into the order at once, so the order always holds the current
        /// field content.
        /// </summary>
        private void textBoxVoucher_TextChanged(object sender, EventArgs e)
        {
            if (Order != null)
            {
                Order.Voucher = textBoxVoucher.Text;
            }
        }

        /// <summary>
        /// The text is compared with the names of three status values; for example "Delivered" sets
        /// OrderStatusEnum.Delivered, while any other text leaves the status unchanged.
        /// </summary>
        private void textBoxStatus_TextChanged(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }

            if (textBoxStatus.Text == OrderStatusEnum.Cancelled.ToString())
            {
                Order.Status = OrderStatusEnum.Cancelled;
            }
            else if (textBoxStatus.Text == OrderStatusEnum.Delivered.ToString())
            {
                Order.Status = OrderStatusEnum.Delivered;
            }
            else if (textBoxStatus.Text == OrderStatusEnum.Submitted.ToString())
            {
                Order.Status = OrderStatusEnum.Submitted;
            }
        }

        /// <summary>
        /// The text is parsed with the current culture; text that does not parse leaves
        /// RegistrationDate as it was instead of writing a default date.
        /// </summary>
        private void textBoxRegistrationDate_TextChanged(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }

            DateTime registrationDate = DateTime.Now;
            if (DateTime.TryParse(textBoxRegistrationDate.Text, out registrationDate))
            {
                Order.RegistrationDate = registrationDate;
            }
        }

        /// <summary>
        /// Same parsing rule as the registration date: only text that parses updates IssuingDate.
        /// </summary>
        private void textBoxIssuingDate_TextChanged(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }

            DateTime issuingDate = DateTime.Now;
            if (DateTime.TryParse(textBoxIssuingDate.Text, out issuingDate))
            {
                Order.IssuingDate = issuingDate;
            }
        }

        /// <summary>
        /// Picker values are written to the order unchanged, including the time part the picker
        /// holds.
        /// </summary>
        private void dateTimePickerOrderDate_ValueChanged(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }
            Order.OrderDate = dateTimePickerOrderDate.Value;
        }

        private void textBoxExternalReference_TextChanged(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }
            Order.ExternalReference = textBoxExternalRef.Text;
        }

        private void textBoxComment_TextChanged(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }
            Order.Comment = textBoxComment.Text;
        }

        /// <summary>
        /// When the delivery date is unknown the picker is always disabled; otherwise it follows
        /// the checkbox's own enabled state, so a disabled unchecked checkbox also leaves the
        /// picker disabled.
        /// </summary>
        private void checkBoxDeliveryDateUnknown_CheckedChanged(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }
            Order.DeliveryDateUnknown = checkBoxDeliveryDateUnknown.Checked;

            if (Order.DeliveryDateUnknown)
            {
                dateTimePickerDeliveryDate.Enabled = false;
            }
            else
            {
                dateTimePickerDeliveryDate.Enabled = checkBoxDeliveryDateUnknown.Enabled;
            }
        }

        /// <summary>
        /// Re-running the checked handler when the checkbox's enabled state changes keeps the
        /// picker's enabled state consistent with the rule above.
        /// </summary>
        private void checkBoxDeliveryDateUnknown_EnabledChanged(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }
            checkBoxDeliveryDateUnknown_CheckedChanged(sender, e);
        }

        private void dateTimePickerDeliveryDate_ValueChanged(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }
            Order.DeliveryDate = dateTimePickerDeliveryDate.Value;
        }

        private void dateTimePickerExpiryDate_ValueChanged(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }
            Order.ExpiryDate = dateTimePickerExpiryDate.Value;
        }

        /// <summary>
        /// The four address lines, the zip code and the town are each copied verbatim into the
        /// matching order property on every change.
        /// </summary>
        private void textBoxAddress1_TextChanged(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }
            Order.Address1 = textBoxAddress1.Text;
        }

        private void textBoxAddress2_TextChanged(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }
            Order.Address2 = textBoxAddress2.Text;
        }

        private void textBoxAddress3_TextChanged(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }
            Order.Address3 = textBoxAddress3.Text;
        }

        private void textBoxAddress4_TextChanged(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }
            Order.Address4 = textBoxAddress4.Text;
        }

        private void textBoxZipCode_TextChanged(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }
            Order.ZipCode = textBoxZipCode.Text;
        }

        private void textBoxTown_TextChanged(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }
            Order.Town = textBoxTown.Text;
        }

        /// <summary>
        /// Saves the sheet, submits the order as a captured order, and closes both this dialog and
        /// the form that owns it once the service accepts it.
        /// </summary>
        private void buttonEditOperations_Click(object sender, EventArgs e)
        {
            if (Order == null)
            {
                return;
            }

            // Bound objects are saved before the order view is built, so the submitted view
            // contains the latest edits.
            SaveBoundObjects();
            ValidationView validResult = OrderServiceManager.MyInstance.SetCapturedOrder(_login, Order.OrderToOrderView(Order));
            // A failed validation shows the message and leaves the dialogs open. The
            // message is owned by the hosting secondary window when there is one.
            if (validResult != null && !validResult.Value)
            {
                IWindowManager owner = _windowManagerOwner;
                Form parentForm = FindForm();
                if (parentForm is SecondaryWindowForm)
                {
                    owner = ((SecondaryWindowForm)parentForm).Manager;
                }

                HelperClass.ShowValidationViewMessage(owner, validResult);
                return;
            }
            // A null validation result counts as success, just as a true one does; both this form
            // and its owner return OK.
            ParentForm.DialogResult = DialogResult.OK;
            ParentForm.Close();
            ParentForm.Owner.DialogResult = DialogResult.OK;
            ParentForm.Owner.Close();
            // Clearing the flag makes the next later load of the sheet reload the order
            // operations.
            _orderOperationsAreLoaded = false;

        }

        #endregion
    }
}

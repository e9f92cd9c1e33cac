/*
 * Keeps the order property sheet's controls in step with the edited Order, fills its captions with
 * localized text, and writes the enabled fields back to every bound order on save.
 * Order_PropertyChanged maps each changed property name to its control. Plain text fields show the
 * value, or an empty string for null. Lookup relations pick from preloaded dictionaries, while
 * customer and delivery contact relations fetch a short view from the B2C customer service and
 * keep a size-limited cache of recent picks. The Status case shows strings that LoadMessages
 * stores, so those messages are unset until it has run. SaveBoundObjects copies from the shared
 * Order only the fields whose control is enabled, then saves each bound order.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Globalization;
using Torvozo.Internationalization;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using Torvozo.Resources;
namespace Torvozo.CRMApplication
{
	/// <summary>
	/// Represents the Order Cluster property sheet.
	/// </summary>
	internal partial class PropertySheetOrder : PropertySheetControl
	{
		#region Private methods implementation
		/// <summary>
		/// Handles the events that occur when a property of the Order is changed.
		/// </summary>
		/// <param name="sender">The PropertyChanged event sender.</param>
		/// <param name="e">The PropertyChangedEventArgs instance containing the event data.</param>
		private void Order_PropertyChanged(Object sender, PropertyChangedEventArgs e)
		{
			// With no Order there is nothing to show, so change events that arrive while Order is
			// unset are ignored.
			if (Order == null)
			{
				return;
			}
			// Only the names listed below update a control; any other property name falls to the
			// default case and changes nothing.
			switch (e.PropertyName)
			{
				case "Address1":
					if (Order.Address1 != null)
					{
						textBoxAddress1.Text = Order.Address1;
					}
					else
					{
						textBoxAddress1.Text = String.Empty;
					}
					break;
				case "Address2":
					if (Order.Address2 != null)
					{
						textBoxAddress2.Text = Order.Address2;
					}
					else
					{
						textBoxAddress2.Text = String.Empty;
					}
					break;
				case "Address3":
					if (Order.Address3 != null)
					{
						textBoxAddress3.Text = Order.Address3;
					}
					else
					{
						textBoxAddress3.Text = String.Empty;
					}
					break;

				case "Address4":
					if (Order.Address4 != null)
					{
						textBoxAddress4.Text = Order.Address4;
					}
					else
					{
						textBoxAddress4.Text = String.Empty;
					}

					break;
				case "B2BCustomerId":
					// The selection is set only when the id is a key of the preloaded
					// _b2bCustomers cache; a null id or one missing from the cache clears the
					// selection instead of reading the indexer.
					if (Order.B2BCustomerId != null &&
						_b2bCustomers.ContainsKey(Order.B2BCustomerId))
					{
						oneToOneRelationB2BCustomer.SelectedObject = _b2bCustomers[Order.B2BCustomerId];
					}
					else
					{
						oneToOneRelationB2BCustomer.SelectedObject = null;
					}
					break;
				case "B2CCustomerId":
					{
						// Unlike the dictionary-backed relations, the customer is fetched from the
						// service on every change, using _login; a null view or a view with an
						// empty Id goes to the else branch.
						ShortView b2cCustomer = B2CCustomerServiceManager.MyInstance.GetShortView(_login, Order.B2CCustomerId);
						if (b2cCustomer != null &&
							!String.IsNullOrEmpty(b2cCustomer.Id))
						{
							// Check in initial dictionary.
							if (!_selectedB2CCustomers.ContainsKey(b2cCustomer.Id) &&
								_selectedB2CCustomers.Count > _cMaxSelectedItemsInOneToOne)
							{
								// Remove the first item.
								string firstKey = null;
								// Trimming happens only when the id is new and the count already
								// exceeds _cMaxSelectedItemsInOneToOne, so the cache can reach one
								// more than that limit: with a limit of 10, a count of 10 adds an
								// 11th, and a count of 11 drops one and then adds.
								foreach (string key in _selectedB2CCustomers.Keys)
								{
									if (!String.IsNullOrEmpty(key))
									{
										firstKey = key;
										break;
									}
								}
								// The removed entry is the first non-empty key the dictionary's
								// enumeration yields; if none is found, nothing is removed before
								// the add.
								if (!String.IsNullOrEmpty(firstKey))
								{
									_selectedB2CCustomers.Remove(firstKey);
								}
							}

							// Add or update item into dictionary.
							_selectedB2CCustomers[b2cCustomer.Id] = new OneToOneRelationStruct(b2cCustomer, b2cCustomer.StringRepresentation);

							// Update the OneToOneRelation list.
							oneToOneB2CCustomer.SelectedObjectChanged -= oneToOneB2CCustomer_SelectedObjectChanged;
							// The values are copied into an array so FillValuesList gets a
							// snapshot of the cache. The change handler was detached just above so
							// that this refill and the selection that follows do not raise
							// oneToOneB2CCustomer_SelectedObjectChanged.
							OneToOneRelationStruct[] cachedValues = new OneToOneRelationStruct[_selectedB2CCustomers.Values.Count];
							_selectedB2CCustomers.Values.CopyTo(cachedValues, 0);
							oneToOneB2CCustomer.FillValuesList(cachedValues);

							// Select the needed B2CCustomer.
							oneToOneB2CCustomer.SelectedObject = _selectedB2CCustomers[b2cCustomer.Id];
							// Detaching and reattaching are paired inside this branch, so the
							// handler stays attached on every other path through this case.
							oneToOneB2CCustomer.SelectedObjectChanged += oneToOneB2CCustomer_SelectedObjectChanged;
						}
						else if (oneToOneB2CCustomer.SelectedObject != null)
						{
							// This clear runs with the handler attached, so it does raise
							// SelectedObjectChanged. It is skipped when nothing is selected.
							oneToOneB2CCustomer.SelectedObject = null;
						}
						// Both refreshes run whether the customer was found or the selection was
						// cleared, so the B2B list and the mandatory-field state always follow the
						// current B2C customer.
						UpdateB2BCustomerList();
						SetMandatoriesDataFilled();
					}
					break;
				case "Comment":
					if (Order.Comment != null)
					{
						textBoxComment.Text = Order.Comment;
					}
					else
					{
						textBoxComment.Text = String.Empty;
					}
					break;
				case "ConformityStatus":
					// Conformity is shown on the item tree, so only the root node is refreshed,
					// and only when the tree has at least one node.
					if (treeViewItems.Nodes.Count > 0)
					{
						RefreshNode(treeViewItems.Nodes[0]);
					}
					break;
				case "CountryId":
					if (Order.CountryId != null &&
						_countries.ContainsKey(Order.CountryId))
					{
						oneToOneRelationCountry.SelectedObject = _countries[Order.CountryId];
					}
					else
					{
						oneToOneRelationCountry.SelectedObject = null;
					}
					break;
				case "DeliveryDate":
					dateTimePickerDeliveryDate.Value = Order.DeliveryDate;
					break;
				case "DeliveryDateUnknown":
					checkBoxDeliveryDateUnknown.Checked = Order.DeliveryDateUnknown;
					break;
				case "ExpiryDate":
					dateTimePickerExpiryDate.Value = Order.ExpiryDate;
					break;
				case "ExternalReference":
					if (Order.ExternalReference != null)
					{
						textBoxExternalRef.Text = Order.ExternalReference;
					}
					else
					{
						textBoxExternalRef.Text = String.Empty;
					}
					break;
				case "InternalReference":
					if (Order.InternalReference != null)
					{
						textBoxOrderId.Text = Order.InternalReference;
					}
					else
					{
						textBoxOrderId.Text = String.Empty;
					}
					break;
				case "IssuingDate":
					textBoxIssuingDate.Text = Order.IssuingDate.ToString();
					break;
				case "LocationId":
					if (Order.LocationId != null &&
						_locations.ContainsKey(Order.LocationId))
					{
						oneToOneRelationLocation.SelectedObject = _locations[Order.LocationId];
					}
					else
					{
						oneToOneRelationLocation.SelectedObject = null;
					}
					break;
				case "OrderDate":
					dateTimePickerOrderDate.Value = Order.OrderDate;
					break;
				case "RegistrationDate":
					textBoxRegistrationDate.Text = Order.RegistrationDate.ToString();
					break;
				case "RejectionReasonId":
					if (Order.RejectionReasonId != null &&
						_rejectionReasons.ContainsKey(Order.RejectionReasonId))
					{
						oneToOneRelationRejectionReason.SelectedObject = _rejectionReasons[Order.RejectionReasonId];
					}
					else
					{
						oneToOneRelationRejectionReason.SelectedObject = null;
					}
					break;
				case "SourceId":
					if (Order.SourceId != null &&
						_sources.ContainsKey(Order.SourceId))
					{
						oneToOneRelationSource.SelectedObject = _sources[Order.SourceId];
					}
					else
					{
						oneToOneRelationSource.SelectedObject = null;
					}
					break;
				case "DeliveryMode":
					// Unlike the other lookups there is no ContainsKey check: the string form of
					// DeliveryMode is the key into _deliveryModes, so every mode the Order can
					// hold must be a key there.
					oneToOneRelationDeliveryMode.SelectedObject = _deliveryModes[Order.DeliveryMode.ToString()];
					// The context update runs after the selection is set, so it sees the new
					// delivery mode.
					UpdateContextDeliveryMode();
					break;
				case "DeliveryContactId":
					{
						// Delivery contacts come from the same B2C customer service and are cached
						// in _selectedDeliveryContacts under the same limit and trimming rule as
						// B2C customers. Unlike that case, no B2B list or mandatory-field refresh
						// follows.
						ShortView deliveryContact = B2CCustomerServiceManager.MyInstance.GetShortView(_login, Order.DeliveryContactId);
						if (deliveryContact != null &&
							!String.IsNullOrEmpty(deliveryContact.Id))
						{
							if (!_selectedDeliveryContacts.ContainsKey(deliveryContact.Id) &&
								_selectedDeliveryContacts.Count > _cMaxSelectedItemsInOneToOne)
							{
								// Remove the first item.
								string firstKey = null;
								foreach (string key in _selectedDeliveryContacts.Keys)
								{
									if (!String.IsNullOrEmpty(key))
									{
										firstKey = key;
										break;
									}
								}
								if (!String.IsNullOrEmpty(firstKey))
								{
									_selectedDeliveryContacts.Remove(firstKey);
								}
							}

							// Add or update item into dictionary.
							_selectedDeliveryContacts[deliveryContact.Id] = new OneToOneRelationStruct(deliveryContact, deliveryContact.StringRepresentation);

							// Update the OneToOneRelation list.
							oneToOneRelationDeliveryContact.SelectedObjectChanged -= oneToOneRelationDeliveryContact_SelectedObjectChanged;
							// As in the B2C customer case, the handler was detached just above so
							// the refill and reselection do not raise
							// oneToOneRelationDeliveryContact_SelectedObjectChanged; it is
							// reattached after the selection.
							OneToOneRelationStruct[] cachedValues = new OneToOneRelationStruct[_selectedDeliveryContacts.Values.Count];
							_selectedDeliveryContacts.Values.CopyTo(cachedValues, 0);
							oneToOneRelationDeliveryContact.FillValuesList(cachedValues);

							// Select the needed B2CCustomer.
							oneToOneRelationDeliveryContact.SelectedObject = _selectedDeliveryContacts[deliveryContact.Id];
							oneToOneRelationDeliveryContact.SelectedObjectChanged += oneToOneRelationDeliveryContact_SelectedObjectChanged;
						}
						else if (oneToOneRelationDeliveryContact.SelectedObject != null)
						{
							oneToOneRelationDeliveryContact.SelectedObject = null;
						}
					}
					break;
				case "Status":
					// The status texts are the messages cached by LoadMessages; any status other
					// than the three listed shows an empty box.
					switch (Order.Status)
					{
						case OrderStatusEnum.Pending:
							textBoxStatus.Text = _statusPendingMessage;
							break;
						case OrderStatusEnum.Closed:
							textBoxStatus.Text = _statusClosedMessage;
							break;
						case OrderStatusEnum.Archived:
							textBoxStatus.Text = _statusArchivedMessage;
							break;
						default:
							textBoxStatus.Text = String.Empty;
							break;
					}
					break;
				// The total is formatted in the main currency returned by the currency service; a
				// null result from Format leaves the label empty.
				case "TotalAmount":
					// Get current currency.
					labelAmountWithTaxValue.Text = CurrencyServiceManager.MyInstance.Format(Order.TotalAmount, CurrencyServiceManager.MyInstance.GetMainCurrency()) ?? String.Empty;
					break;
				case "Town":
					if (Order.Town != null)
					{
						textBoxTown.Text = Order.Town;
					}
					else
					{
						textBoxTown.Text = String.Empty;
					}
					break;
				case "Voucher":
					if (Order.Voucher != null)
					{
						textBoxVoucher.Text = Order.Voucher;
					}
					else
					{
						textBoxVoucher.Text = String.Empty;
					}
					break;
				case "ZipCode":
					if (Order.ZipCode != null)
					{
						textBoxZipCode.Text = Order.ZipCode;
					}
					else
					{
						textBoxZipCode.Text = String.Empty;
					}
					break;
				default:
					break;
			}
		}

		/// <summary>
		/// Loads the messages.
		/// </summary>
		private void LoadMessages()
		{
			// Set tab name.
			tabPageFeatures.Text = FindMessage(LocalizationEnum.Features);
			tabPageOperations.Text = FindMessage(LocalizationEnum.Operations);

			// Set group box identification.
			groupBoxIdentification.Text = FindMessage(LocalizationEnum.Identification);
			groupBoxOrderStatus.Text = FindMessage(LocalizationEnum.OrderStatus);
			// The field labels below pass String.Empty as the second argument to
			// LocalizedText.StringConcatenationColon, so each caption is the localized message put
			// into that colon pattern with nothing after it.
			groupBoxOrderDelivery.Text = FindMessage(LocalizationEnum.OrderDelivery);
			// Set label for B2CCustomer
			massEditionLabelB2CCustomer.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.B2CCustomer), String.Empty);
			// Set label for B2BCustomer
			massEditionLabelB2BCustomer.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.B2BCustomer), String.Empty);
			// Set label for Voucher
			massEditionLabelVoucher.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Voucher), String.Empty);
			// Set label for OrderId
			massEditionLabelOrderId.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.OrderId), String.Empty);

			// Set external ref
			massEditionLabelExternalRef.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.ExternalRef), String.Empty);

			// Set label Source
			massEditionLabelSource.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.OrderSource), String.Empty);
			// Set label Order Date
			massEditionLabelOrderDate.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.OrderDate), String.Empty);
			// Set label Registration Date
			massEditionLabelRegistrationDate.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.RegistrationDate), String.Empty);
			// Set label Status
			massEditionLabelStatus.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Status), String.Empty);
			// Set Comment Label
			massEditionLabelComment.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Comment), String.Empty);
			// Set Rejection Reason.
			massEditionLabelRejectionReason.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.ReasonRejection), String.Empty);
			// Set Issuing Date.
			massEditionLabelIssuingDate.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.IssuingDate), String.Empty);
			// Delivery mode.
			massEditionLabelDeliveryMode.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.DeliveryMode), String.Empty);
			// Delivery date.
			massEditionLabelDeliveryDate.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.DeliveryDate), String.Empty);
			// The checkbox caption is the bare message, without the colon pattern used for the
			// field labels.
			checkBoxDeliveryDateUnknown.Text = FindMessage(LocalizationEnum.DeliveryDateUnknown);
			// Location
			LabelLocation.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Location), String.Empty);
			// Contact
			massEditionLabelDeliveryContact.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Contact), String.Empty);

			// Set Address Label
			massEditionLabelAddress.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.HomeAddress), String.Empty);
			// Set label ZipCode
			massEditionLabelZipCode.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.ZipCode), String.Empty);
			// Set label Town
			massEditionLabelTown.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Town), String.Empty);
			// Set label Country
			massEditionLabelCountry.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Country), String.Empty);

			massEditionExpiryDate.Text = String.Format(LocalizedText.StringConcatenationColon, (FindMessage(LocalizationEnum.ExpiryDate)), String.Empty);

			// Set tool tips.
			buttonEditOperations.ToolTipText = FindMessage(LocalizationEnum.ButtonEditOperationsToolTipText);
			buttonEditB2CCustomer.ToolTipText = FindMessage(LocalizationEnum.ButtonEditB2CCustomerToolTipText);
			buttonSetConformity.ToolTipText = FindMessage(LocalizationEnum.ButtonSetConformityToolTipText);
			buttonSetConformityUnChecked.ToolTipText = FindMessage(LocalizationEnum.ButtonSetConformityUnCheckedToolTipText);
			buttonSetConformityChecked.ToolTipText = FindMessage(LocalizationEnum.ButtonSetConformityCheckedToolTipText);
			buttonSetConformityBlocked.ToolTipText = FindMessage(LocalizationEnum.ButtonSetConformityBlockedToolTipText);

			// Load messages.
			labelAmountTaxFree.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.AmountTaxFree), string.Empty);
			labelAmountWithTax.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.AmountWithTax), string.Empty);
			labelTaxAmount.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.TaxAmount), string.Empty);

			// These three strings are not shown on any control here; they are stored for the
			// Status case of Order_PropertyChanged, which reads them on each status change.
			_statusPendingMessage = FindMessage(LocalizationEnum.StatusPending);
			_statusClosedMessage = FindMessage(LocalizationEnum.StatusClosed);
			_statusArchivedMessage = FindMessage(LocalizationEnum.StatusArchived);
		}
		#endregion

		#region Public methods implementation
		/// <summary>
		/// Saves the bound objects.
		/// </summary>
		public override void SaveBoundObjects()
		{
			// Order holds the edited values that are copied to the bound orders, so with no Order
			// there is nothing to save.
			if (Order == null)
			{
				return;
			}
			// Saving runs only when WorkingObject is an Order. The foreach casts each element of
			// boundObjects to Order, so every bound object must be one.
			if (WorkingObject is Order)
			{
				if (boundObjects.Count > 0)
				{
					foreach (Order order in boundObjects)
					{
						// The Enabled state of each control decides whether its field is copied; a
						// disabled control leaves the bound order's own value in place. For
						// example, with textBoxTown enabled and textBoxZipCode disabled, every
						// bound order gets Order.Town but keeps its own ZipCode.
						if (textBoxAddress1.Enabled)
						{
							order.Address1 = Order.Address1;
						}
						if (textBoxAddress2.Enabled)
						{
							order.Address2 = Order.Address2;
						}
						if (textBoxAddress3.Enabled)
						{
							order.Address3 = Order.Address3;
						}
						if (textBoxAddress4.Enabled)
						{
							order.Address4 = Order.Address4;
						}
						if (oneToOneRelationB2BCustomer.Enabled)
						{
							order.B2BCustomerId = Order.B2BCustomerId;
						}
						if (oneToOneB2CCustomer.Enabled)
						{
							order.B2CCustomerId = Order.B2CCustomerId;
						}
						if (textBoxComment.Enabled)
						{
							order.Comment = Order.Comment;
						}
						if (oneToOneRelationCountry.Enabled)
						{
							order.CountryId = Order.CountryId;
						}
						// DeliveryDate is copied only when both the picker and the unknown-date
						// checkbox are enabled, while DeliveryDateUnknown needs only the checkbox.
						if (dateTimePickerDeliveryDate.Enabled && checkBoxDeliveryDateUnknown.Enabled)
						{
							order.DeliveryDate = Order.DeliveryDate;
						}
						if (checkBoxDeliveryDateUnknown.Enabled)
						{
							order.DeliveryDateUnknown = Order.DeliveryDateUnknown;
						}
						if (dateTimePickerExpiryDate.Enabled)
						{
							order.ExpiryDate = Order.ExpiryDate;
						}
						if (textBoxExternalRef.Enabled)
						{
							order.ExternalReference = Order.ExternalReference;
						}
						if (oneToOneRelationDeliveryMode.Enabled)
						{
							order.DeliveryMode = Order.DeliveryMode;
						}
						// Here and for registration date and status, the gate is the Enabled state
						// of the display text box, and the value copied is the Order property, not
						// the box's text.
						if (textBoxIssuingDate.Enabled)
						{
							order.IssuingDate = Order.IssuingDate;
						}
						if (oneToOneRelationLocation.Enabled)
						{
							order.LocationId = Order.LocationId;
						}
						if (dateTimePickerOrderDate.Enabled)
						{
							order.OrderDate = Order.OrderDate;
						}
						if (textBoxRegistrationDate.Enabled)
						{
							order.RegistrationDate = Order.RegistrationDate;
						}
						if (oneToOneRelationRejectionReason.Enabled)
						{
							order.RejectionReasonId = Order.RejectionReasonId;
						}
						if (oneToOneRelationSource.Enabled)
						{
							order.SourceId = Order.SourceId;
						}
						if (textBoxStatus.Enabled)
						{
							order.Status = Order.Status;
						}
						if (textBoxTown.Enabled)
						{
							order.Town = Order.Town;
						}
						if (textBoxVoucher.Enabled)
						{
							order.Voucher = Order.Voucher;
						}
						if (textBoxZipCode.Enabled)
						{
							order.ZipCode = Order.ZipCode;
						}
						if (oneToOneRelationDeliveryContact.Enabled)
						{
							order.DeliveryContactId = Order.DeliveryContactId;
						}
						// Each order is saved on its own, right after its fields are copied.
						order.Save();
					}
					// Reset value
					massEditionLabelB2CCustomer.Enabled = false;
					oneToOneB2CCustomer.Enabled = false;
				}
			}
		}
		#endregion
	}
}

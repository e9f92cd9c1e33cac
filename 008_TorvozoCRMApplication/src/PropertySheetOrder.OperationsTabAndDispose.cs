/*
 * Loads the order operations tab on first use and tears down the order property sheet. The tab
 * selection handler loads operations only when the operations page is chosen and its flag says
 * they are not yet loaded, showing a wait cursor meanwhile. On the managed path, Dispose calls
 * Remove on the bound controls and detaches event handlers from the created menu items, the order
 * and two relation controls. It then releases images, icons, the timer, the report viewer and
 * components before calling the base Dispose.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using CrystalDecisions.CrystalReports.Engine;

using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using Torvozo.Application;
using Torvozo.Internationalization;
using Torvozo.Helpers;


namespace Torvozo.CRMApplication
{
    internal partial class PropertySheetOrder : PropertySheetControl
    {
		private void tabControl_Selecting(Object sender, TabControlCancelEventArgs e)
		{
			// The previous cursor is saved so it can be put back once any loading is done.
			var oldCursor = Cursor;
			Cursor = Cursors.WaitCursor;
			// Selecting any other page, or the operations page once loaded, does no work beyond
			// the brief cursor swap.
			if((e.TabPage == tabPageOperations) && !_orderOperationsAreLoaded)
			{ UpdateOrderOperations(); }
			Cursor = oldCursor;
		}

		#region Dispose

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Managed objects are released only when disposing is true; otherwise control goes
			// straight to the base call.
			if (disposing)
			{
				this.dateTimePickerDeliveryDate.Remove();
				this.dateTimePickerOrderDate.Remove();
				this.oneToOneRelationB2BCustomer.Remove();
				this.oneToOneRelationCountry.Remove();
				this.oneToOneRelationLocation.Remove();
				this.oneToOneRelationRejectionReason.Remove();
				this.oneToOneRelationSource.Remove();
				this.textBoxAddress1.Remove();
				this.textBoxAddress2.Remove();
				this.textBoxAddress3.Remove();
				this.textBoxAddress4.Remove();
				this.oneToOneB2CCustomer.Remove();
				this.textBoxComment.Remove();
				this.textBoxExternalRef.Remove();
				this.textBoxIssuingDate.Remove();
				this.textBoxOrderId.Remove();
				this.textBoxRegistrationDate.Remove();
				this.textBoxStatus.Remove();
				this.textBoxTown.Remove();
				this.textBoxVoucher.Remove();
				this.textBoxZipCode.Remove();
				this.oneToOneRelationDeliveryContact.Remove();
				this.oneToOneRelationDeliveryMode.Remove();
				this.reportViewer.Remove();
				this.treeViewItems.Remove();

				// Each created menu item has its Click handler detached before disposal, and
				// clearing the list means a second Dispose finds nothing left to release.
				if(_createdToolStripMenuItem.Count > 0)
				{
					foreach(var item in _createdToolStripMenuItem)
					{
						item.Click -= SetConformityInvalidWithReason_Click;
						item.Dispose();
					}
					_createdToolStripMenuItem.Clear();
				}

				// Each image and icon is nulled after disposal, so a repeated Dispose call skips
				// it.
				if(_padTreeView != null)
				{
					_padTreeView.Dispose();
					_padTreeView = null;
				}

				if(_editOperationsImage != null)
				{
					_editOperationsImage.Dispose();
					_editOperationsImage = null;
				}

				if(_editB2CCustomerImage != null)
				{
					_editB2CCustomerImage.Dispose();
					_editB2CCustomerImage = null;
				}

				if(_setConformityImage != null)
				{
					_setConformityImage.Dispose();
					_setConformityImage = null;
				}

				if(_imgProduct != null)
				{
					_imgProduct.Dispose();
					_imgProduct = null;
				}
				if(_imgPackage != null)
				{
					_imgPackage.Dispose();
					_imgPackage = null;
				}
				if(_imgProduced != null)
				{
					_imgProduced.Dispose();
					_imgProduced = null;
				}
				if(_imgOrder != null)
				{
					_imgOrder.Dispose();
					_imgOrder = null;
				}
				if(_imgTicket != null)
				{
					_imgTicket.Dispose();
					_imgTicket = null;
				}
				if(_imgBlank != null)
				{
					_imgBlank.Dispose();
					_imgBlank = null;
				}
				if(_setConformityCheckedImage != null)
				{
					_setConformityCheckedImage.Dispose();
					_setConformityCheckedImage = null;
				}
				if(_setConformityUncheckedImage != null)
				{
					_setConformityUncheckedImage.Dispose();
					_setConformityUncheckedImage = null;
				}
				if(_setConformityInvalidImage != null)
				{
					_setConformityInvalidImage.Dispose();
					_setConformityInvalidImage = null;
				}
				if(_setConformityBlockedImage != null)
				{
					_setConformityBlockedImage.Dispose();
					_setConformityBlockedImage = null;
				}
				if(_iconOrder != null)
				{
					_iconOrder.Dispose();
					_iconOrder = null;
				}
				if(_iconTicket != null)
				{
					_iconTicket.Dispose();
					_iconTicket = null;
				}
				// The timer is stopped before disposal so no further ticks are raised during
				// teardown.
				if(timerCheckingReport != null)
				{
					timerCheckingReport.Stop();
					timerCheckingReport.Dispose();
				}

				// Each step sits in its own empty catch, so a failure clearing the document does
				// not stop the viewer disposal or the steps that follow.
				if(reportViewer.ReportDocument != null)
				{
					try
					{ reportViewer.ReportDocument = null; }
					catch { }
					try
					{ reportViewer.Dispose(); }
					catch { }
				}

				// Order may be null, so its handler is detached only when an order is bound.
				if(Order != null)
				{
					Order.PropertyChanged -= Order_PropertyChanged;
				}
				oneToOneRelationDeliveryContact.SelectedObjectChanged -= oneToOneRelationDeliveryContact_SelectedObjectChanged;
				oneToOneB2CCustomer.SelectedObjectChanged -= oneToOneB2CCustomer_SelectedObjectChanged;

				if(components != null)
				{
					components.Dispose();
				}
			}
			// The base Dispose runs whether disposing is true or false.
			base.Dispose(disposing);
		}

		#endregion
	}
}

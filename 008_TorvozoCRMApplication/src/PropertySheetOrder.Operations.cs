/*
 * Builds and drives the order's operations tab: a tree of the order, its operations and their
 * ticket items, with tax totals, a checking report for the selected node, and conformity status
 * editing. UpdateOrderOperations fetches the operations, builds the tree and totals, and calls
 * RefreshTree, which formats every node through RefreshNode. Selecting a node only records it in
 * _selectedNode; a timer later loads its checking report, so quick arrow-key moves do not load a
 * report for every node. The conformity buttons and menus route through SetNodeConformityStatus,
 * which updates the order object, rolls ticket statuses up to the order, and redraws the affected
 * nodes and report. The rest applies the hidden and disabled property masks to the form's controls
 * and keeps the product-list splitter at a fixed width ratio.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    internal partial class PropertySheetOrder : PropertySheetControl
    {
        #region Operations treeview

        /// <summary>
        /// Rebuilds the whole operations tree from the service and recomputes the tax-free and tax
        /// totals shown under it. Must run on the UI thread, since it touches controls.
        /// </summary>
        private void UpdateOrderOperations()
        {
            // Set before the null check, so an order that is missing still counts as loaded and
            // the tree stays empty.
            _orderOperationsAreLoaded = true;
            _flatNodes = new List<TreeNode>();
            treeViewItems.Nodes.Clear();

            if (this.Order == null)
            {
                return;
            }
            // Operation nodes keyed by operation Id, so child operations can later be attached
            // under their main operation. A duplicate operation Id makes Dictionary.Add throw.
            Dictionary<string, TreeNode> hashNodes = new Dictionary<string, TreeNode>();

            // The fetched operations replace any the order held, so the tree always reflects the
            // service's current list.
            this.Order.Operations = OrderServiceManager.MyInstance.GetOrderOperations(_login, Order.OrderToOrderView(this.Order));

            decimal totalTaxAmount = 0m;
            decimal totalAmountWithTaxes = 0m;

            if ((this.Order.Operations != null) && (this.Order.Operations.Length > 0))
            {
                TreeNode rootNode = new TreeNode();
                rootNode.Tag = this.Order;
                _flatNodes.Add(rootNode);

                foreach (OrderOperationView operation in this.Order.Operations)
                {
                    decimal taxAmount = 0m;

                    // Amount is taken as tax-inclusive, so the tax is the part above the net
                    // amount. Example: Amount 120 and TaxRate 20 give 120 - 120*100/120 = 20 of
                    // tax and a net of 100.
                    if ((operation.Amount == 0) || (operation.TaxRate == 0))
                    {
                        taxAmount = 0;
                    }
                    else if (operation.TaxRate != (-100))
                    {
                        taxAmount = operation.Amount -
                            (operation.Amount * 100m / (100m + operation.TaxRate));
                    }

                    totalTaxAmount += taxAmount;
                    totalAmountWithTaxes += operation.Amount;

                    // Each operation is formatted in its own currency, but the totals below are
                    // shown in the main currency.
                    CurrencyView currency = CurrencyServiceManager.MyInstance.GetCurrency(operation.CurrencyId);

                    string unitPrice = CurrencyServiceManager.MyInstance.Format(operation.UnitPrice, currency);
                    // A null from Format is turned into an empty string so later text building
                    // never sees null.
                    if (unitPrice == null)
                    {
                        unitPrice = string.Empty;
                    }

                    string amount = CurrencyServiceManager.MyInstance.Format(operation.Amount, currency);
                    if (amount == null)
                    {
                        amount = string.Empty;
                    }

                    TreeNode currentNode = new TreeNode();
                    currentNode.Tag = operation;
                    _flatNodes.Add(currentNode);

                    // Operation nodes are not attached yet; nesting waits until every operation
                    // has a node, because a main operation may come after its child in the list.
                    hashNodes.Add(operation.Id, currentNode);
                    // Items hang directly under their operation; items carry no nesting of their
                    // own.
                    if (operation.Items != null)
                    {
                        foreach (OrderOperationItemView item in operation.Items)
                        {
                            TreeNode itemNode = new TreeNode();
                            itemNode.Tag = item;
                            _flatNodes.Add(itemNode);

                            currentNode.Nodes.Add(itemNode);
                        }
                    }
                }

                if (this.tabControl.SelectedTab == this.tabPageOperations)
                {
                    treeViewItems.Select();
                }

                // The root goes into the tree before operations are attached under it. Only root,
                // operation and item nodes end up in the tree.
                treeViewItems.Nodes.Add(rootNode);

                foreach (TreeNode node in hashNodes.Values)
                {
                    OrderOperationView operation = (OrderOperationView)node.Tag;
                    // An empty MainOrderOperationId marks a top-level operation, which goes
                    // straight under the order node.
                    if (string.IsNullOrEmpty(operation.MainOrderOperationId))
                    {
                        rootNode.Nodes.Add(node);
                    }
                    else
                    {
                        TreeNode mainNode = null;
                        hashNodes.TryGetValue(operation.MainOrderOperationId, out mainNode);
                        // If the main operation Id is not among the fetched operations, the node
                        // is attached nowhere and does not appear in the tree, though it stays in
                        // _flatNodes.
                        if (mainNode != null)
                        {
                            mainNode.Nodes.Add(node);
                        }
                    }
                }

                // Run after nesting so every attached node gets its text, colour and image;
                // unattached nodes are skipped.
                RefreshTree(rootNode);
            }

            CurrencyView systemCurrency = CurrencyServiceManager.MyInstance.GetMainCurrency();
            // Net amount is gross minus tax. With the example above, 120 - 20 gives a tax-free
            // total of 100.
            string taxAmountFree = CurrencyServiceManager.MyInstance.Format((totalAmountWithTaxes - totalTaxAmount), systemCurrency);
            if (taxAmountFree == null)
            {
                taxAmountFree = string.Empty;
            }

            string taxAmountText = CurrencyServiceManager.MyInstance.Format(totalTaxAmount, systemCurrency);
            if (taxAmountText == null)
            {
                taxAmountText = string.Empty;
            }

            labelAmountTaxFreeValue.Text = taxAmountFree;
            labelTaxAmountValue.Text = taxAmountText;

            // When the server total differs from the sum of operations, the order is reloaded and
            // the TotalAmount change handler is raised so the displayed total follows.
            if (totalAmountWithTaxes != this.Order.TotalAmount)
            {
                this.Order.Retrieve();
                this.Order_PropertyChanged(this, new PropertyChangedEventArgs("TotalAmount"));
            }

            // The checking-report timer only runs when _checkingRight is true; without it no
            // report is ever loaded on selection.
            timerCheckingReport.Enabled = _checkingRight;

            // Button states depend on the selected node, so they are recomputed after the tree is
            // rebuilt.
            UpdateOperationsContext();

            treeViewItems.ExpandAll();

            treeViewItems.Select();
            treeViewItems.Focus();

            if (treeViewItems.Nodes.Count > 0)
            {
                // Selecting the order node fires AfterSelect, which lets the timer load the
                // order's checking report.
                treeViewItems.SelectedNode = treeViewItems.Nodes[0];
            }

            // Voucher ref. must be modifiable in orders created without an external ref.
            if (String.IsNullOrEmpty(textBoxExternalRef.Text))
                textBoxVoucher.Enabled = true;
        }

        /// <summary>
        /// Depth-first: a node is formatted before its children. Only nodes reachable from the
        /// given node are refreshed.
        /// </summary>
        private void RefreshTree(TreeNode node)
        {
            RefreshNode(node);

            foreach (TreeNode childNode in node.Nodes)
            {
                RefreshTree(childNode);
            }
        }

        /// <summary>
        /// Builds node text as "text: contact, reason", where the contact part appears only when a
        /// contact view is given and the reason part only when the Id is in _rejectionReasons.
        /// Status picks the colour: Checked dark green, Blocked blue, Invalid red, any other black.
        /// </summary>
        private void RefreshNode(OrderConformityStatusEnum conformityStatus, string rejectionReasonId, OperationImageKeyEnum imageKey, string text, ShortView contactView, object tag, TreeNode node)
        {
            node.Text = text;
            if (contactView != null)
            {
                node.Text = node.Text + LocalizedText.Colon + " " + contactView.StringRepresentation;
            }
            // An unknown rejection reason Id is left out of the text instead of causing a lookup
            // error.
            if ((!string.IsNullOrEmpty(rejectionReasonId)) && (_rejectionReasons.ContainsKey(rejectionReasonId)))
            {
                node.Text = node.Text + ", " + _rejectionReasons[rejectionReasonId].DisplayedName;
            }

            switch (conformityStatus)
            {
                case OrderConformityStatusEnum.Checked:
                    node.ForeColor = Color.DarkGreen;
                    break;
                case OrderConformityStatusEnum.Blocked:
                    node.ForeColor = Color.Blue;
                    break;
                case OrderConformityStatusEnum.Invalid:
                    node.ForeColor = Color.Red;
                    break;
                default:
                    node.ForeColor = Color.Black;
                    break;
            }

            node.Tag = tag;
            // The image key is the enum member's name, so the tree's image list must contain keys
            // spelled like the OperationImageKeyEnum members.
            node.ImageKey = imageKey.ToString();
            node.SelectedImageKey = imageKey.ToString();
        }

        /// <summary>
        /// Picks the text, contact, status and image for the node from its Tag type. Tags of any
        /// other type leave the node unchanged.
        /// </summary>
        private void RefreshNode(TreeNode node)
        {
            if (node == null)
            {
                return;
            }

            if (node.Tag is OrderOperationView)
            {
                OrderOperationView operation = (OrderOperationView)node.Tag;
                OperationImageKeyEnum imageKey = GetOperationImageKey(operation);
                ShortView contactView = B2CCustomerServiceManager.MyInstance.GetShortView(_login, operation.B2CCustomerId);
                // Operations are always drawn with Unchecked status and no reason: only items and
                // the order carry a conformity colour.
                RefreshNode(OrderConformityStatusEnum.Unchecked, string.Empty, imageKey, operation.StringRepresentation, contactView, operation, node);
            }
            else if (node.Tag is OrderOperationItemView)
            {
                OrderOperationItemView item = (OrderOperationItemView)node.Tag;
                // Removed items get a distinct image; every other item status shows the ticket
                // image.
                OperationImageKeyEnum imageKey = (item.Status == OrderOperationStatusEnum.Removed) ? OperationImageKeyEnum.Removed : OperationImageKeyEnum.Ticket;
                ShortView contactView = B2CCustomerServiceManager.MyInstance.GetShortView(_login, item.B2CCustomerId);
                RefreshNode(item.ConformityStatus, item.RejectionReasonId, imageKey, item.StringRepresentation, contactView, item, node);
            }
            else if (node.Tag is Order)
            {
                Order order = (Order)node.Tag;
                // The order node has no contact suffix, since null is passed for the contact view.
                RefreshNode(order.ConformityStatus, order.RejectionReasonId, OperationImageKeyEnum.Order, order.ToString(), null, order, node);
            }
        }

        /// <summary>
        /// Maps the operation's product type to its tree image; any type not listed falls back to
        /// the main-product image.
        /// </summary>
        private OperationImageKeyEnum GetOperationImageKey(OrderOperationView orderOperation)
        {
            switch (orderOperation.ProductType)
            {
                case OrderOperationProductTypeEnum.Package:
                    return OperationImageKeyEnum.Package;
                case OrderOperationProductTypeEnum.Merchandise:
                    return OperationImageKeyEnum.Merchandise;
                case OrderOperationProductTypeEnum.TicketProduct:
                    return OperationImageKeyEnum.TicketProduct;
                default:
                    return OperationImageKeyEnum.MainProduct;
            }
        }

        /// <summary>
        /// Returns the B2C customer Id of whatever the node holds, or an empty string for no node,
        /// no Tag or an unrecognized Tag type. Callers treat the empty string as "no customer".
        /// </summary>
        private string GetNodeB2CCustomerId(TreeNode node)
        {
            if ((node == null) || (node.Tag == null))
            {
                return string.Empty;
            }

            if (node.Tag is OrderOperationView)
            {
                return ((OrderOperationView)node.Tag).B2CCustomerId;
            }
            if(node.Tag is OrderOperationItemView)
            {
                return ((OrderOperationItemView)node.Tag).B2CCustomerId;
            }
            if (node.Tag is Order)
            {
                return ((Order)node.Tag).B2CCustomerId;
            }

            return string.Empty;
        }

        /// <summary>
        /// Only records the selection; loading the report is left to timerCheckingReport_Tick.
        /// </summary>
        private void treeViewItems_AfterSelect(object sender, TreeViewEventArgs e)
        {
            _selectedNode = e.Node;
        }

        #endregion

        #region CheckingReport

        /// <summary>
        /// Loads the checking report that matches the node's Tag type into the viewer. An
        /// unrecognized Tag sets the viewer's report to null.
        /// </summary>
        private void RefreshCheckingReport(TreeNode node)
        {
            if ((node == null) || (node.Tag == null))
            {
                return;
            }

            ReportDocument reportDocument = null;
            if (node.Tag is OrderOperationView)
            {
                reportDocument = OrderServiceManager.MyInstance.GetOrderOperationCheckingReport(_login, (OrderOperationView)node.Tag);
            }
            else if (node.Tag is OrderOperationItemView)
            {
                reportDocument = OrderServiceManager.MyInstance.GetOrderOperationItemCheckingReport(_login, (OrderOperationItemView)node.Tag);
            }
            else if (node.Tag is Order)
            {
                // For the order node the report is built from this.Order, not from the node's Tag.
                reportDocument = OrderServiceManager.MyInstance.GetOrderCheckingReport(_login, Order.OrderToOrderView(this.Order));
            }

            this.reportViewer.ReportDocument = reportDocument;

            // Button states are refreshed here because this runs after each selection change the
            // timer handles and after each status change.
            UpdateOperationsContext();

            treeViewItems.Focus();
        }

        /// <summary>
        /// Loads the report for the selected node only when it differs from the last checked node
        /// and at least minNodeSelectionDelay milliseconds have passed since the last load.
        /// </summary>
        private void timerCheckingReport_Tick(object sender, EventArgs e)
        {
            if ((_selectedNode != null) && (_checkingNode != _selectedNode) && (lastNodeSelection.AddMilliseconds(minNodeSelectionDelay) < DateTime.Now))
            {
                // Stopping and restarting around the load makes the next interval count from after
                // the report has been loaded.
                timerCheckingReport.Stop();

                _checkingNode = _selectedNode;
                RefreshCheckingReport(_selectedNode);

                lastNodeSelection = DateTime.Now;
                timerCheckingReport.Start();
            }
        }

        #endregion

        #region ConformityStatus menu

        /// <summary>
        /// Handles choosing a rejection reason in the Invalid drop-down. The menu item's Tag holds
        /// the reason as a ShortView; its Id becomes the rejection reason.
        /// </summary>
        private void SetConformityInvalidWithReason_Click(object sender, EventArgs e)
        {
            ToolStripMenuItem menuItem = (ToolStripMenuItem)sender;
            TreeNode selectedNode = this.treeViewItems.SelectedNode;

            if ((menuItem != null) && (selectedNode != null) && (selectedNode.Tag != null))
            {
                // The chosen reason stays checked and becomes the button tooltip, so a later click
                // on the button itself reuses it.
                CheckMenuItem(menuItem);
                this.buttonSetConformityInvalid.ToolTipText = menuItem.Text;
                ShortView reasonView = (ShortView)menuItem.Tag;
                if (reasonView != null)
                {
                    SetNodeConformityStatus(this.treeViewItems.SelectedNode, OrderConformityStatusEnum.Invalid, reasonView.Id);
                }
            }
        }

        /// <summary>
        /// Same as the Invalid handler, but sets Blocked status with the chosen reason.
        /// </summary>
        private void SetConformityBlockedWithReason_Click(object sender, EventArgs e)
        {
            ToolStripMenuItem menuItem = (ToolStripMenuItem)sender;
            TreeNode selectedNode = this.treeViewItems.SelectedNode;

            if ((menuItem != null) && (selectedNode != null) && (selectedNode.Tag != null))
            {
                CheckMenuItem(menuItem);
                this.buttonSetConformityBlocked.ToolTipText = menuItem.Text;
                ShortView reasonView = (ShortView)menuItem.Tag;
                if (reasonView != null)
                {
                    SetNodeConformityStatus(this.treeViewItems.SelectedNode, OrderConformityStatusEnum.Blocked, reasonView.Id);
                }
            }
        }

        /// <summary>
        /// Leaves exactly the given item checked among its siblings. Every entry of the parent
        /// drop-down must be a ToolStripMenuItem, because foreach casts each one.
        /// </summary>
        private void CheckMenuItem(ToolStripMenuItem menuItem)
        {
            foreach (ToolStripMenuItem m in ((ToolStripDropDownItem)menuItem.OwnerItem).DropDownItems)
                m.Checked = (m == menuItem);
        }

        /// <summary>
        /// Reapplies the checked reason from the drop-down. If no reason has been checked yet, the
        /// click does nothing.
        /// </summary>
        private void buttonSetConformityInvalid_Click(object sender, EventArgs e)
        {
            foreach (ToolStripMenuItem m in ((ToolStripDropDownItem)sender).DropDownItems)
            {
                if (m.Checked)
                {
                    this.SetConformityInvalidWithReason_Click(m, EventArgs.Empty);
                    return;
                }
            }
        }

        private void buttonSetConformityBlocked_Click(object sender, EventArgs e)
        {
            foreach (ToolStripMenuItem m in ((ToolStripDropDownItem)sender).DropDownItems)
            {
                if (m.Checked)
                {
                    this.SetConformityBlockedWithReason_Click(m, EventArgs.Empty);
                    return;
                }
            }
        }

        /// <summary>
        /// Checked and Unchecked carry no rejection reason, so an empty Id is passed.
        /// </summary>
        private void buttonSetConformityChecked_Click(object sender, EventArgs e)
        {
            SetNodeConformityStatus(this.treeViewItems.SelectedNode, OrderConformityStatusEnum.Checked, string.Empty);
        }

        private void buttonSetConformityUnChecked_Click(object sender, EventArgs e)
        {
            SetNodeConformityStatus(this.treeViewItems.SelectedNode, OrderConformityStatusEnum.Unchecked, string.Empty);
        }

        /// <summary>
        /// Only ticket items and the order node accept a status; operation nodes and unknown tags
        /// are ignored.
        /// </summary>
        private void SetNodeConformityStatus(TreeNode node, OrderConformityStatusEnum conformityStatus, string rejectionReasonId)
        {
            if ((node == null) || (node.Tag == null))
            {
                return;
            }

            if (node.Tag is OrderOperationItemView)
            {
                SetOperationItemConformityStatus(node, conformityStatus, rejectionReasonId);
            }
            else if (node.Tag is Order)
            {
                SetOrderConformityStatus(node, conformityStatus, rejectionReasonId);
            }

        }

        /// <summary>
        /// Updates one ticket, redraws it and its report, then rolls all ticket statuses up to the
        /// order.
        /// </summary>
        private void SetOperationItemConformityStatus(TreeNode node, OrderConformityStatusEnum conformityStatus, string rejectionReasonId)
        {
            OrderOperationItemView item = (OrderOperationItemView)node.Tag;
            this.Order.UpdateOperationItem(item, conformityStatus, rejectionReasonId);

            TreeNode rootNode = this.treeViewItems.Nodes[0];
            Order order = (Order)rootNode.Tag;

            RefreshNode(node);
            RefreshCheckingReport(node);

            // Each count walks the whole tree from the root, so the roll-up always reflects every
            // ticket, not just the changed one.
            int invalidCount = GetTicketConformityStatusCount(rootNode, OrderConformityStatusEnum.Invalid);
            int blockedCount = GetTicketConformityStatusCount(rootNode, OrderConformityStatusEnum.Blocked);
            int validCount = GetTicketConformityStatusCount(rootNode, OrderConformityStatusEnum.Checked);

            // Roll-up rules, in order: all tickets Checked gives Checked; no Invalid or Blocked
            // gives Unchecked; any Blocked gives Blocked; otherwise Invalid. Example: three
            // tickets that are Checked, Blocked and Invalid give Blocked, because Blocked is
            // tested first. With no tickets, 0 equals 0 and the order becomes Checked.
            if (validCount == GetTicketCount(rootNode))
            {
                order.ConformityStatus = OrderConformityStatusEnum.Checked;
            }
            else if (invalidCount == 0 && blockedCount == 0)
            {
                order.ConformityStatus = OrderConformityStatusEnum.Unchecked;
            }
            else if (blockedCount > 0)
            {
                order.ConformityStatus = OrderConformityStatusEnum.Blocked;
            }
            else if (invalidCount > 0)
            {
                order.ConformityStatus = OrderConformityStatusEnum.Invalid;
            }
        }

        /// <summary>
        /// Invalid applies to the order alone, with its reason. Any other status is pushed to the
        /// order and every ticket in the tree, with the reasons cleared.
        /// </summary>
        private void SetOrderConformityStatus(TreeNode node, OrderConformityStatusEnum conformityStatus, string rejectionReasonId)
        {
            TreeNode rootNode = this.treeViewItems.Nodes[0];
            if (conformityStatus == OrderConformityStatusEnum.Invalid)
            {
                this.Order.ConformityStatus = conformityStatus;
                this.Order.RejectionReasonId = rejectionReasonId;
                RefreshNode(node);
            }
            else
            {
                SetTreeConformityStatus(conformityStatus, string.Empty, rootNode);
            }

            RefreshCheckingReport(node);
        }


        /// <summary>
        /// Recursive, depth-first. Operation nodes are not changed themselves but are still walked
        /// so their tickets are reached.
        /// </summary>
        private void SetTreeConformityStatus(OrderConformityStatusEnum status, string rejectionReasonId, TreeNode node)
        {
            if (node.Tag is OrderOperationItemView)
            {
                OrderOperationItemView item = (OrderOperationItemView)node.Tag;
                this.Order.UpdateOperationItem(item, status, rejectionReasonId);
                RefreshNode(node);
            }
            else if (node.Tag is Order)
            {
                ((Order)node.Tag).ConformityStatus = status;
                RefreshNode(node);
            }

            foreach (TreeNode n in node.Nodes)
            {
                SetTreeConformityStatus(status, rejectionReasonId, n);
            }
        }

        /// <summary>
        /// Counts ticket items with the given status, going down only through operation nodes.
        /// Items found directly under the order node are counted too.
        /// </summary>
        private int GetTicketConformityStatusCount(TreeNode node, OrderConformityStatusEnum status)
        {
            int count = 0;

            foreach (TreeNode n in node.Nodes)
            {
                if (n.Tag is OrderOperationView)
                {
                    count += this.GetTicketConformityStatusCount(n, status);
                }
                else if (n.Tag is OrderOperationItemView)
                {
                    if (((OrderOperationItemView)n.Tag).ConformityStatus == status)
                    {
                        count++;
                    }
                }
            }

            return count;
        }

        /// <summary>
        /// Counts every ticket item reachable through operation nodes, whatever its status; used as
        /// the "all tickets" total in the roll-up.
        /// </summary>
        private int GetTicketCount(TreeNode node)
        {
            int count = 0;

            foreach (TreeNode n in node.Nodes)
            {
                if (n.Tag is OrderOperationView)
                {
                    count += this.GetTicketCount(n);
                }
                else if (n.Tag is OrderOperationItemView)
                {
                    count++;
                }
            }

            return count;
        }

        #endregion

        /// <summary>
        /// The property masks are reapplied each time the sheet becomes visible, not only once at
        /// creation.
        /// </summary>
        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
            if (this.Visible)
            {
                UpdatePropertyContext();
            }
        }

        /// <summary>
        /// Shows each field and its label only if its property is not in the hidden mask. Comment
        /// and delivery mode are only ever disabled here, never enabled again.
        /// </summary>
        private void UpdatePropertyContext()
        {
            this.textBoxExternalRef.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.ExternalRef);
            this.massEditionLabelExternalRef.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.ExternalRef);

            this.oneToOneRelationSource.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.Source);
            this.massEditionLabelSource.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.Source);

            this.dateTimePickerOrderDate.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.OrderDate);
            this.massEditionLabelOrderDate.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.OrderDate);

            this.panelDeliveryDate.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.DeliveryDate);

            this.dateTimePickerExpiryDate.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.ExpiryDate);
            this.massEditionExpiryDate.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.ExpiryDate);

            this.panelDeliveryContact.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.DeliveryAddress);
            this.panelAddress.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.DeliveryAddress);
            this.panelTown.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.DeliveryAddress);

            this.oneToOneRelationB2BCustomer.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.B2BCustomer);
            this.massEditionLabelB2BCustomer.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.B2BCustomer);

            this.massEditionLabelRejectionReason.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.RejectionReasonId);
            this.oneToOneRelationRejectionReason.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.RejectionReasonId);

            this.oneToOneRelationLocation.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.LocationId);
            this.LabelLocation.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.LocationId);

            if (!this.IsEnabledAllowed(AvailableProperties4OrderWindow.Comment))
            {
                this.textBoxComment.Enabled = false;
                this.massEditionLabelComment.Enabled = false;
            }

            if (!this.IsEnabledAllowed(AvailableProperties4OrderWindow.DeliveryMode))
            {
                this.oneToOneRelationDeliveryMode.Enabled = false;
                this.massEditionLabelDeliveryMode.Enabled = false;
            }
        }

        /// <summary>
        /// Links the label to its control only when the property is both visible and editable.
        /// </summary>
        private void SetLabelControls(MassEditionLabel label, Control control, AvailableProperties4OrderWindow property)
        {
            if (this.IsEnabledAllowed(property) && this.IsVisibleAllowed(property))
            {
                base.SetLabelControls(label, control);
            }
        }

        /// <summary>
        /// Disabling always applies; enabling is skipped when the property is in the disabled mask,
        /// so the mask cannot be overridden by callers.
        /// </summary>
        private void SetEnabled(AvailableProperties4OrderWindow property, Control control, bool visible)
        {
            if (visible && !IsEnabledAllowed(property))
            {
                return;
            }

            control.Enabled = visible;
        }

        /// <summary>
        /// Hiding always applies; showing is skipped when the property is in the hidden mask.
        /// </summary>
        private void SetVisible(AvailableProperties4OrderWindow property, Control control, bool visible)
        {
            if (visible && !IsVisibleAllowed(property))
            {
                return;
            }

            control.Visible = visible;
        }

        /// <summary>
        /// Flag test: true unless every bit of the property is in _hiddenProperties. Example: a
        /// property made of bits A and B with only A hidden still counts as visible.
        /// </summary>
        private bool IsVisibleAllowed(AvailableProperties4OrderWindow property)
        {
            return (((this._hiddenProperties & property) != property));
        }

        /// <summary>
        /// Same flag test against _disabledProperties.
        /// </summary>
        private bool IsEnabledAllowed(AvailableProperties4OrderWindow property)
        {
            return (((this._disabledProperties & property) != property));
        }

        /// <summary>
        /// Returns the requested state, turned to false when enabling a property that the disabled
        /// mask forbids.
        /// </summary>
        private bool IsControlEnabled(bool enabled, AvailableProperties4OrderWindow property)
        {
            if (enabled && !IsEnabledAllowed(property))
            {
                return false;
            }

            return enabled;
        }

        /// <summary>
        /// Refills the B2B customer list for the order and selects the first entry. Entries sharing
        /// an Id overwrite each other in _b2bCustomers, so the selection is the last value with
        /// that Id.
        /// </summary>
        private void UpdateB2BCustomerList()
        {
            List<OneToOneRelationStruct> values = new List<OneToOneRelationStruct>();
            ShortView[] list = OrderServiceManager.MyInstance.GetListItem(_login, Order.OrderToOrderView(this.Order), OrderDataListEnum.B2BCustomers);
            _b2bCustomers.Clear();
            if (list != null)
            {
                foreach (ShortView b2bCustomer in list)
                {
                    OneToOneRelationStruct value = new OneToOneRelationStruct(b2bCustomer, b2bCustomer.StringRepresentation);
                    values.Add(value);
                    _b2bCustomers[b2bCustomer.Id] = value;
                }
            }
            this.oneToOneRelationB2BCustomer.FillValuesList(values.ToArray());
            if (values.Count > 0)
            {
                this.oneToOneRelationB2BCustomer.SelectedObject = _b2bCustomers[((ShortView)values[0].RelatedObject).Id];
            }
        }

        /// <summary>
        /// Resize and Layout both rerun the same helper, so the mandatory panel is updated
        /// whichever event fires.
        /// </summary>
        private void panelIdentification1_Resize(object sender, EventArgs e)
        {
            PresentationLayerHelper.UpdateMandatoryPanelOnResize((Control)sender);
        }

        private void panelIdentification1_Layout(object sender, LayoutEventArgs e)
        {
            PresentationLayerHelper.UpdateMandatoryPanelOnResize((Control)sender);
        }

        /// <summary>
        /// Address fields are editable only when the delivery mode is Address and the mode control
        /// is enabled; the contact panel also needs _modifyDeliveryContactIsAllowed. The location
        /// picker is editable only for Collect.
        /// </summary>
        private void UpdateContextDeliveryMode()
        {
            bool deliveryAddress = false;
            if (this.Order != null)
            {
                deliveryAddress = (this.Order.DeliveryMode == OrderDeliveryModeEnum.Address);
            }

            bool customerAllowed = (deliveryAddress && this.oneToOneRelationDeliveryMode.Enabled);

            SetEnabled(AvailableProperties4OrderWindow.DeliveryAddress, this.panelDeliveryContact, (customerAllowed && _modifyDeliveryContactIsAllowed));
            SetEnabled(AvailableProperties4OrderWindow.DeliveryAddress, this.panelAddress, customerAllowed);
            SetEnabled(AvailableProperties4OrderWindow.DeliveryAddress, this.panelTown, customerAllowed);

            bool customerCollect = (this.Order != null) && (this.Order.DeliveryMode == OrderDeliveryModeEnum.Collect);
            SetEnabled(AvailableProperties4OrderWindow.LocationId, this.oneToOneRelationLocation, customerCollect);

            // The delivery contact panel is shown only when a contact Id is set. If Order is null,
            // deliveryAddress is false and the short-circuit skips reading DeliveryContactId.
            SetVisible(AvailableProperties4OrderWindow.DeliveryAddress, this.panelDeliveryContact, deliveryAddress && !string.IsNullOrEmpty(this.Order.DeliveryContactId));
            SetVisible(AvailableProperties4OrderWindow.DeliveryAddress, this.panelAddress, deliveryAddress);
            SetVisible(AvailableProperties4OrderWindow.DeliveryAddress, this.panelTown, deliveryAddress);
        }

        /// <summary>
        /// customerAllowed depends on whether the delivery mode control is enabled, so a change to
        /// that state reruns the delivery context.
        /// </summary>
        private void oneToOneRelationDeliveryMode_EnabledChanged(object sender, EventArgs e)
        {
            UpdateContextDeliveryMode();
        }

        /// <summary>
        /// Opens the editor for the customer of the selected node, then redraws the node and its
        /// report so an edited name shows at once.
        /// </summary>
        private void buttonEditB2CCustomer_Click(object sender, EventArgs e)
        {
            string contactId = GetNodeB2CCustomerId(this.treeViewItems.SelectedNode);

            if ((this.Order == null) || string.IsNullOrEmpty(contactId))
            {
                return;
            }

            Cursor oldCursor = Cursor;
            Cursor = Cursors.WaitCursor;
            EditB2CCustomer(contactId);
            RefreshNode(this.treeViewItems.SelectedNode);
            RefreshCheckingReport(this.treeViewItems.SelectedNode);
            Cursor = oldCursor;
        }

        /// <summary>
        /// Recomputes every operations-tab button from the current tree selection.
        /// </summary>
        private void UpdateOperationsContext()
        {
            this.buttonEditB2CCustomer.Enabled = !string.IsNullOrEmpty(GetNodeB2CCustomerId(this.treeViewItems.SelectedNode));
            this.buttonSetConformity.Enabled = IsButtonSetConformityEnabled();
            this.buttonSetConformityChecked.Enabled = IsButtonSetConformityCheckedEnabled();
            this.buttonSetConformityUnChecked.Enabled = IsButtonSetConformityUncheckedEnabled();
            this.buttonSetConformityInvalid.Enabled = IsButtonSetConformityInvalidEnabled();
            this.buttonSetConformityBlocked.Enabled = IsButtonSetConformityBlockedEnabled();
        }

        /// <summary>
        /// Blocked and Invalid can be set only on ticket items, never on the order or an operation.
        /// </summary>
        private bool IsButtonSetConformityBlockedEnabled()
        {
            TreeNode node = this.treeViewItems.SelectedNode;
            if ((node != null) && (node.Tag != null) &&
                (node.Tag is OrderOperationItemView))
            {
                return true;
            }

            return false;
        }

        private bool IsButtonSetConformityInvalidEnabled()
        {
            TreeNode node = this.treeViewItems.SelectedNode;
            if ((node != null) && (node.Tag != null) &&
                (node.Tag is OrderOperationItemView))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// For tickets, enabled unless already Checked. For the order, enabled only when the
        /// ConformityStatus property is hidden from the sheet and the order is not already Checked.
        /// </summary>
        private bool IsButtonSetConformityCheckedEnabled()
        {
            TreeNode node = this.treeViewItems.SelectedNode;
            if ((node != null) && (node.Tag != null))
            {
                if (node.Tag is OrderOperationItemView)
                {
                    return (GetNodeConformityStatus(node) != OrderConformityStatusEnum.Checked);
                }
                else if (node.Tag is Order)
                {
                    return (this.IsVisibleAllowed(AvailableProperties4OrderWindow.ConformityStatus) == false) &&
                        (GetNodeConformityStatus(node) != OrderConformityStatusEnum.Checked);
                }
            }

            return false;
        }

        /// <summary>
        /// Mirror of the Checked rule: enabled unless the node already has Unchecked status.
        /// </summary>
        private bool IsButtonSetConformityUncheckedEnabled()
        {
            TreeNode node = this.treeViewItems.SelectedNode;
            if ((node != null) && (node.Tag != null))
            {
                if (node.Tag is OrderOperationItemView)
                {
                    return (GetNodeConformityStatus(node) != OrderConformityStatusEnum.Unchecked);
                }
                else if (node.Tag is Order)
                {
                    return (this.IsVisibleAllowed(AvailableProperties4OrderWindow.ConformityStatus) == false) &&
                        (GetNodeConformityStatus(node) != OrderConformityStatusEnum.Unchecked);
                }
            }

            return false;
        }

        /// <summary>
        /// Enables the conformity drop-down for tickets always, and for the order only when the
        /// ConformityStatus property is hidden.
        /// </summary>
        private bool IsButtonSetConformityEnabled()
        {
            TreeNode node = this.treeViewItems.SelectedNode;
            if ((node != null) && (node.Tag != null))
            {
                if (node.Tag is OrderOperationItemView)
                {
                    return true;
                }
                else if (node.Tag is Order)
                {
                    return (this.IsVisibleAllowed(AvailableProperties4OrderWindow.ConformityStatus) == false);
                }
            }

            return false;
        }

        /// <summary>
        /// Returns the status held by a ticket or the order; any other node, or none, counts as
        /// Unchecked.
        /// </summary>
        private OrderConformityStatusEnum GetNodeConformityStatus(TreeNode node)
        {
            if ((node != null) && (node.Tag != null))
            {
                if (this.treeViewItems.SelectedNode.Tag is OrderOperationItemView)
                {
                    return ((OrderOperationItemView)node.Tag).ConformityStatus;
                }
                else if (node.Tag is Order)
                {
                    return ((Order)node.Tag).ConformityStatus;
                }
            }

            return OrderConformityStatusEnum.Unchecked;
        }

        /// <summary>
        /// Keeps the splitter at the same share of the panel width. A factor of 0 means the user
        /// never moved it, so the default divisor 1.5 applies: a 600-pixel panel puts the split at
        /// 400.
        /// </summary>
        private void panelProductList_SizeChanged(object sender, EventArgs e)
        {
            if (_proportionFactor == 0)
                this.splitterGrid.SplitPosition = Convert.ToInt32(panelProductList.Width / 1.5);
            else
                this.splitterGrid.SplitPosition = Convert.ToInt32(panelProductList.Width / _proportionFactor);
        }

        /// <summary>
        /// Stores width divided by split position. Example: width 600 and split 200 give a factor
        /// of 3, so widening to 900 moves the split to 300. A zero position is ignored so the
        /// factor never becomes infinite.
        /// </summary>
        private void splitterGrid_SplitterMoved(object sender, SplitterEventArgs e)
        {
            if (this.splitterGrid.SplitPosition != 0)
                _proportionFactor = panelProductList.Width / (double)this.splitterGrid.SplitPosition;
        }
    }
}

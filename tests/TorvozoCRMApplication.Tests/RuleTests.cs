// The rules that the jobs of part 008 rest on: rights, conformity states, links.
using System;
using System.Windows.Forms;
using Torvozo.CRMServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using Xunit;

namespace Torvozo.CRMApplication.Tests
{
    /// <summary>
    /// These tests check rights, how conformity states combine, customer links and the card limit.
    /// Some call the service singletons directly, others open a sheet through its window manager.
    /// </summary>
    public class RuleTests
    {
        /// <summary>
        /// xUnit makes a new instance for each fact, so each test gets its own "admin" login.
        /// </summary>
        private readonly LoginView _admin = TestHost.Login("admin");

        [Fact]
        public void Rights_AnOrderIsReadOnlyWithoutTheUpdateRight_AndItsConformityButtonsHidden()
        {
            OrderView stored = TestHost.NewOrderWithOperations(_admin, TestHost.NewCustomer(_admin, "Readonly").Id, 2m);
            using (TestHost host = new TestHost())
            using (OrderPropertySheetWindowManager asGuest = new OrderPropertySheetWindowManager(TestHost.Login("guest"), stored.Id, false))
            using (OrderPropertySheetWindowManager asCashier = new OrderPropertySheetWindowManager(TestHost.Login("cashier"), stored.Id, false))
            {
                // The same order is read-only for the "guest" login but editable for "cashier".
                Assert.True(asGuest.PropertySheetControl.IsReadOnly);
                Assert.False(asCashier.PropertySheetControl.IsReadOnly);
                // SetMandatoriesDataFilled is called by name before Visible is read. The cashier's
                // conformity-checked button is expected to be hidden after it runs.
                TestHost.Call(asCashier.PropertySheetControl, "SetMandatoriesDataFilled");
                Assert.False(TestHost.Field<ToolStripButton>(asCashier.PropertySheetControl, "buttonSetConformityChecked").Visible);
            }
        }

        [Fact]
        public void Conformity_ABlockedTicketBlocksTheOrder_OverAnInvalidOne()
        {
            // There are three tickets of 1 each, one per operation, so tickets under different
            // operations can be given different states.
            OrderView stored = TestHost.NewOrderWithOperations(_admin, TestHost.NewCustomer(_admin, "Blocked").Id, 1m, 1m, 1m);
            using (TestHost host = new TestHost())
            using (OrderPropertySheetWindowManager window = new OrderPropertySheetWindowManager(_admin, stored.Id, false))
            {
                PropertySheetOrder sheet = (PropertySheetOrder)window.PropertySheetControl;
                TestHost.Call(sheet, "UpdateOrderOperations");
                TreeView tree = TestHost.Field<TreeView>(sheet, "treeViewItems");
                ToolStripSplitButton invalid = TestHost.Field<ToolStripSplitButton>(sheet, "buttonSetConformityInvalid");
                ToolStripSplitButton blocked = TestHost.Field<ToolStripSplitButton>(sheet, "buttonSetConformityBlocked");

                tree.SelectedNode = tree.Nodes[0].Nodes[0].Nodes[0];
                // The handler is called with the split button itself as sender.
                TestHost.Call(sheet, "buttonSetConformityInvalid_Click", invalid, EventArgs.Empty);
                Assert.Equal(OrderConformityStatusEnum.Invalid, sheet_Order(tree).ConformityStatus);

                tree.SelectedNode = tree.Nodes[0].Nodes[1].Nodes[0];
                // A second ticket marked Blocked moves the order from Invalid to Blocked, so
                // Blocked takes precedence over Invalid.
                TestHost.Call(sheet, "buttonSetConformityBlocked_Click", blocked, EventArgs.Empty);
                Assert.Equal(OrderConformityStatusEnum.Blocked, sheet_Order(tree).ConformityStatus);
                // The first ticket, the one marked Invalid, is expected to carry the rejection
                // reason id "PHOTO".
                OrderOperationItemView ticket = (OrderOperationItemView)tree.Nodes[0].Nodes[0].Nodes[0].Tag;
                Assert.Equal("PHOTO", ticket.RejectionReasonId);
            }
        }

        /// <summary>
        /// Returns the Order held in the tree root's Tag, where the sheet keeps the order whose
        /// conformity status is checked.
        /// </summary>
        private static Order sheet_Order(TreeView tree)
        {
            return (Order)tree.Nodes[0].Tag;
        }

        [Fact]
        public void Links_AreRefusedWithoutTheRight_AndNeverTwice()
        {
            B2CCustomerView child = TestHost.NewCustomer(_admin, "Twice");
            ShortView childView = B2CCustomerServiceManager.MyInstance.GetShortView(_admin, child.Id);
            // The group is created from the child customer, then converted to a short view for the
            // link calls.
            ShortView group = B2CCustomerServiceManager.MyInstance.ToShortView(B2CCustomerServiceManager.MyInstance.CreateNewB2CCustomerGroup(_admin, child.Id));

            // The guest is refused, the admin's first parent link succeeds, and the same link
            // added again from the group's side is refused. A link from a customer to itself is
            // refused as well.
            Assert.False(B2CCustomerLinkServiceManager.MyInstance.AddParentLink(TestHost.Login("guest"), childView, group).Value);
            Assert.True(B2CCustomerLinkServiceManager.MyInstance.AddParentLink(_admin, childView, group).Value);
            Assert.False(B2CCustomerLinkServiceManager.MyInstance.AddChildLink(_admin, group, childView).Value);
            Assert.False(B2CCustomerLinkServiceManager.MyInstance.AddChildLink(_admin, childView, childView).Value);
        }

        [Fact]
        public void Cards_OneCardOnly_RefusesASecondCard()
        {
            B2CCustomerView customer = TestHost.NewCustomer(_admin, "Onecard");
            // The customer is limited to one card and then given one. The cards relation on the
            // customer sheet is therefore expected to disallow adding another.
            customer.CardsQuantityAllowed = CardQuantityEnum.One;
            B2CCustomerServiceManager.MyInstance.UpdateObject(_admin, customer);
            CardServiceManager.MyInstance.CreateNewCard(_admin, customer.Id);
            using (TestHost host = new TestHost())
            using (B2CCustomerPropertySheetWindowManager window = new B2CCustomerPropertySheetWindowManager(_admin, customer.Id, false, false))
            {
                OneToNRelationCards cards = TestHost.Field<OneToNRelationCards>(window.PropertySheetControl, "oneToNRelationCards");
                Assert.False(cards.AllowAdd);
            }
        }
    }
}

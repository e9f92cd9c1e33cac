// One test per order job of part 008, driven through the window managers and sheets as the host
// drives them (TestHost answers the windows they ask for).
using System;
using System.Linq;
using System.Windows.Forms;
using Torvozo.CRMServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using Xunit;

namespace Torvozo.CRMApplication.Tests
{
    /// <summary>
    /// Each test creates its own customers and orders through TestHost helpers and the service
    /// singletons. It then drives a pad, sheet or form as the host would, and reads the stored
    /// result back through OrderServiceManager.MyInstance.
    /// </summary>
    public class OrderJobTests
    {
        /// <summary>
        /// xUnit makes a new instance for each fact, so every test gets a fresh "admin" login. That
        /// login is used both for setup data and for jobs that need full rights.
        /// </summary>
        private readonly LoginView _admin = TestHost.Login("admin");

        [Fact]
        public void OrderPad_CreatesAnOrderForTheCustomerChosenInItsSheet_AndListsIt()
        {
            B2CCustomerView customer = TestHost.NewCustomer(_admin, "Padcreate");
            using (TestHost host = new TestHost())
            using (OrderObjectPadWindowManager pad = new OrderObjectPadWindowManager(_admin))
            {
                // This queued answer serves the property sheet that CreateObject opens. It takes
                // the new Order from the sheet's window manager, sets its customer and returns OK,
                // so the order can be saved.
                host.Then(e =>
                {
                    Order order = (Order)((Torvozo.Application.PropertySheetWindowManager)e.WindowManager).SelectedObjects[0];
                    order.B2CCustomerId = customer.Id;
                    return DialogResult.OK;
                });
                // CreateObject returns the new order's id. The checks below use it as a pad key
                // and cast it to string for GetFullView.
                object id = pad.CreateObject(typeof(Order));

                Assert.NotNull(id);
                // Each pad entry pairs an id with display text, and that text is expected to
                // include the customer's name "Padcreate".
                Assert.Contains(pad.GetObjects(), o => o.Key.Equals(id) && o.Value.Contains("Padcreate"));
                Assert.Equal(customer.Id, ((OrderView)OrderServiceManager.MyInstance.GetFullView(_admin, (string)id)).B2CCustomerId);
            }
        }

        [Fact]
        public void OrderPad_WithoutTheCreateRight_RefusesWithTheServersMessage()
        {
            // The "guest" login is expected to lack the Order.Create right.
            using (TestHost host = new TestHost())
            using (OrderObjectPadWindowManager pad = new OrderObjectPadWindowManager(TestHost.Login("guest")))
            {
                // A refusal shows up three ways: CreateObject returns null, a message naming the
                // right reaches the host, and no window title is recorded because no sheet opened.
                Assert.Null(pad.CreateObject(typeof(Order)));
                Assert.Contains(host.Messages, m => m.Contains("Order.Create"));
                Assert.Empty(host.WindowTitles);
            }
        }

        [Fact]
        public void OrderPad_ACashiersCancelOfANewOrderLeavesNothing()
        {
            // No host.Then answer is queued here. The test expects the cashier's create to end in
            // null with no message.
            using (TestHost host = new TestHost())
            using (OrderObjectPadWindowManager pad = new OrderObjectPadWindowManager(TestHost.Login("cashier")))
            {
                // The count is taken before the create and compared after it, so a cancelled
                // create must not leave an order behind.
                int orders = pad.GetObjects().Length;
                Assert.Null(pad.CreateObject(typeof(Order)));
                Assert.Empty(host.Messages);
                Assert.Equal(orders, pad.GetObjects().Length);
            }
        }

        [Fact]
        public void OrderPads_ShowTheirOwnOrders()
        {
            // The three orders for one customer differ in one way each: the first keeps its
            // creation status, the second becomes Produced, and the third is due 30 days out.
            B2CCustomerView customer = TestHost.NewCustomer(_admin, "Pads");
            OrderView pending = TestHost.NewOrderWithOperations(_admin, customer.Id, 10m);
            OrderView produced = TestHost.NewOrderWithOperations(_admin, customer.Id, 10m);
            produced.Status = OrderStatusEnum.Produced;
            OrderServiceManager.MyInstance.UpdateObject(_admin, produced);
            OrderView later = TestHost.NewOrderWithOperations(_admin, customer.Id, 10m);
            later.DeliveryDate = DateTime.Today.AddDays(30);
            OrderServiceManager.MyInstance.UpdateObject(_admin, later);

            // Reads only the ids (keys) of a pad's entries, so lists from different pads can be
            // compared.
            Func<Torvozo.Application.ObjectPadWindowManager, object[]> ids = p => p.GetObjects().Select(o => o.Key).ToArray();
            using (TestHost host = new TestHost())
            {
                // This pad is narrowed to the one customer. The assertion below expects exactly
                // the three orders, in creation order.
                object[] customerOrders = ids(new OrderObjectPadWindowManager(_admin, customer.Id, false));
                object[] pendingOrders = ids(new PendingOrderObjectPadWindowManager(_admin));
                // Only orders due within 7 days belong here. The "later" order, due in 30 days,
                // falls outside because 30 > 7, while the "pending" order keeps its creation
                // delivery date.
                object[] dueOrders = ids(new PendingOrderObjectPadWindowManager(_admin, TimeSpan.FromDays(7)));
                object[] producedOrders = ids(new ProducedOrderObjectPadWindowManager(_admin));

                // Assert.Equal on arrays checks the order of the ids as well as which ids are
                // present.
                Assert.Equal(new object[] { pending.Id, produced.Id, later.Id }, customerOrders);
                Assert.Contains(pending.Id, pendingOrders);
                Assert.DoesNotContain(produced.Id, pendingOrders);
                Assert.Contains(pending.Id, dueOrders);
                Assert.DoesNotContain(later.Id, dueOrders);
                Assert.Contains(produced.Id, producedOrders);
                Assert.DoesNotContain(pending.Id, producedOrders);
            }
        }

        [Fact]
        public void CashDesk_ProducesTheAcceptedPendingOrders_ListedAsProduced_ThenDeliversThem()
        {
            // The two orders, of 4 and 6, must each be produced, and then only the first
            // delivered. The buyer's short view is the key for both history reports.
            B2CCustomerView customer = TestHost.NewCustomer(_admin, "Producer");
            OrderView first = TestHost.NewOrderWithOperations(_admin, customer.Id, 4m);
            OrderView second = TestHost.NewOrderWithOperations(_admin, customer.Id, 6m);
            ShortView buyer = B2CCustomerServiceManager.MyInstance.GetShortView(_admin, customer.Id);
            using (TestHost host = new TestHost())
            {
                using (PendingOrderObjectPadWindowManager pending = new PendingOrderObjectPadWindowManager(_admin))
                {
                    // The selection and OK result are set before FinishProcess. The pad is then
                    // handed to the cash desk's HostForm.TakeOver, which is expected to produce
                    // both orders.
                    pending.SelectedIds = new object[] { first.Id, second.Id };
                    pending.DialogResult = DialogResult.OK;
                    Assert.True(pending.FinishProcess());
                    Torvozo.CashDeskHost.HostForm.TakeOver(null, _admin, pending);
                }
                // This pad is opened only after the takeover, so it shows the orders in their new
                // status.
                using (ProducedOrderObjectPadWindowManager produced = new ProducedOrderObjectPadWindowManager(_admin))
                {
                    // The list is filtered to these two ids because the produced pad can also hold
                    // orders made by other tests. Their relative order must be first, then second.
                    Assert.Equal(new object[] { first.Id, second.Id }, produced.GetObjects().Select(o => o.Key).Where(id => id.Equals(first.Id) || id.Equals(second.Id)).ToArray());
                    // One sale-history row is expected per produced order, giving two.
                    Assert.Equal(2, B2CCustomerServiceManager.MyInstance.GetSaleHistoryReport(_admin, buyer).Data.Rows.Count);
                    // Only the first order is selected, so the takeover delivers just that one.
                    produced.SelectedIds = new object[] { first.Id };
                    produced.DialogResult = DialogResult.OK;
                    Assert.True(produced.FinishProcess());
                    Torvozo.CashDeskHost.HostForm.TakeOver(null, _admin, produced);
                }
                // Neither takeover may raise a message.
                Assert.Empty(host.Messages);
            }
            Assert.Equal(OrderStatusEnum.Delivered, ((OrderView)OrderServiceManager.MyInstance.GetFullView(_admin, first.Id)).Status);
            // One miles-history row is expected, matching the single delivered order.
            Assert.Equal(1, B2CCustomerServiceManager.MyInstance.GetMilesHistoryReport(_admin, buyer).Data.Rows.Count);
        }

        [Fact]
        public void OrderPad_OpensTheSheetOfTheChosenOrder_AndSavesItsEdits()
        {
            B2CCustomerView customer = TestHost.NewCustomer(_admin, "Open");
            OrderView stored = TestHost.NewOrderWithOperations(_admin, customer.Id, 5m);
            using (TestHost host = new TestHost())
            using (OrderObjectPadWindowManager pad = new OrderObjectPadWindowManager(_admin))
            {
                // This answer edits two text boxes, found by field name, and returns OK.
                // OpenObject must then save both edits.
                host.Then(e =>
                {
                    TextBox comment = TestHost.Field<TextBox>(e.Control, "textBoxComment");
                    comment.Text = "Call before delivery";
                    TestHost.Field<TextBox>(e.Control, "textBoxAddress4").Text = "Building B";
                    return DialogResult.OK;
                });
                // OpenObject reports true once the sheet is confirmed and saved.
                Assert.True(pad.OpenObject(stored.Id));
            }
            OrderView saved = (OrderView)OrderServiceManager.MyInstance.GetFullView(_admin, stored.Id);
            Assert.Equal("Call before delivery", saved.Comment);
            Assert.Equal("Building B", saved.Address4);
        }

        [Fact]
        public void OrderSheet_ShowsTheOperationsTreeAndTheirTotals()
        {
            // The two amounts, 12 and 24, add up to 36. The sheet is expected to show this as 30
            // tax-free plus 6 tax.
            OrderView stored = TestHost.NewOrderWithOperations(_admin, TestHost.NewCustomer(_admin, "Tree").Id, 12m, 24m);
            using (TestHost host = new TestHost())
            using (OrderPropertySheetWindowManager window = new OrderPropertySheetWindowManager(_admin, stored.Id, false))
            {
                // The sheet control is created by the window manager without being shown, so the
                // tree is filled by calling UpdateOrderOperations by name.
                PropertySheetOrder sheet = (PropertySheetOrder)window.PropertySheetControl;
                TestHost.Call(sheet, "UpdateOrderOperations");

                TreeView tree = TestHost.Field<TreeView>(sheet, "treeViewItems");
                // The root node is the order. It has one child per operation, two here, and each
                // operation holds one ticket node.
                Assert.Equal(2, tree.Nodes[0].Nodes.Count);
                Assert.Equal(1, tree.Nodes[0].Nodes[0].Nodes.Count);
                // The expected texts come from the same Format call, so the check does not depend
                // on the currency's symbol or culture.
                CurrencyView euro = CurrencyServiceManager.MyInstance.GetMainCurrency();
                Assert.Equal(CurrencyServiceManager.MyInstance.Format(30m, euro), TestHost.Field<Label>(sheet, "labelAmountTaxFreeValue").Text);
                Assert.Equal(CurrencyServiceManager.MyInstance.Format(6m, euro), TestHost.Field<Label>(sheet, "labelTaxAmountValue").Text);
            }
        }

        [Fact]
        public void OrderSheet_ConformityButtons_CheckTheTicketsAndTheOrder_AndShowTheCheckingReport()
        {
            OrderView stored = TestHost.NewOrderWithOperations(_admin, TestHost.NewCustomer(_admin, "Conform").Id, 8m, 9m);
            using (TestHost host = new TestHost())
            using (OrderPropertySheetWindowManager window = new OrderPropertySheetWindowManager(_admin, stored.Id, false))
            {
                PropertySheetOrder sheet = (PropertySheetOrder)window.PropertySheetControl;
                TestHost.Call(sheet, "UpdateOrderOperations");
                TreeView tree = TestHost.Field<TreeView>(sheet, "treeViewItems");
                // Each ticket is the single child of its operation node.
                TreeNode firstTicket = tree.Nodes[0].Nodes[0].Nodes[0];
                TreeNode secondTicket = tree.Nodes[0].Nodes[1].Nodes[0];

                tree.SelectedNode = firstTicket;
                // The handler is called by name with a null sender. Checking one of the two
                // tickets leaves the order Unchecked.
                TestHost.Call(sheet, "buttonSetConformityChecked_Click", null, EventArgs.Empty);
                Assert.Equal(OrderConformityStatusEnum.Unchecked, ((Order)tree.Nodes[0].Tag).ConformityStatus);
                ReportViewerControl report = TestHost.Field<ReportViewerControl>(sheet, "reportViewer");
                // The checking report's first row already shows the checked ticket.
                Assert.Equal(OrderConformityStatusEnum.Checked.ToString(), report.ReportDocument.Data.Rows[0]["Conformity"]);

                tree.SelectedNode = secondTicket;
                // Once the second ticket is checked too, the order itself becomes Checked.
                TestHost.Call(sheet, "buttonSetConformityChecked_Click", null, EventArgs.Empty);
                Assert.Equal(OrderConformityStatusEnum.Checked, ((Order)tree.Nodes[0].Tag).ConformityStatus);

                // FinishProcess saves the sheet, and the checks after the using block read the
                // stored order and tickets back.
                Assert.True(window.FinishProcess());
            }
            OrderView saved = (OrderView)OrderServiceManager.MyInstance.GetFullView(_admin, stored.Id);
            Assert.Equal(OrderConformityStatusEnum.Checked, saved.ConformityStatus);
            // Every operation's first item must have been saved as Checked.
            Assert.All(OrderServiceManager.MyInstance.GetOrderOperations(_admin, saved), o => Assert.Equal(OrderConformityStatusEnum.Checked, o.Items[0].ConformityStatus));
        }

        [Fact]
        public void OrderSheet_EditOperations_HandsTheOrderToTheCashDeskForCapture()
        {
            OrderView stored = TestHost.NewOrderWithOperations(_admin, TestHost.NewCustomer(_admin, "Capture").Id, 3m);
            using (TestHost host = new TestHost())
            using (OrderObjectPadWindowManager pad = new OrderObjectPadWindowManager(_admin))
            {
                // The sheet, shown over its pad's window, closes itself and the pad's window with
                // OK once the order is handed over.
                DialogResult padResult = DialogResult.None;
                // This answer puts the sheet control into a real PropertySheetForm, shown modally
                // over a plain owner Form. Edit operations is clicked once the form appears, and a
                // 15-second timer closes the form if nothing else does, so the test cannot hang.
                host.Then(e =>
                {
                    using (Form padForm = new Form())
                    using (PropertySheetForm sheetForm = new PropertySheetForm(e.WindowManager, e.Control))
                    {
                        padForm.Show();
                        sheetForm.Shown += delegate { TestHost.Call(e.Control, "buttonEditOperations_Click", null, EventArgs.Empty); };
                        using (Timer giveUp = new Timer { Interval = 15000 })
                        {
                            giveUp.Tick += delegate { sheetForm.Close(); };
                            giveUp.Start();
                            sheetForm.ShowDialog(padForm);
                        }
                        // The owner's DialogResult is captured to check that the sheet closed its
                        // owner with OK.
                        padResult = padForm.DialogResult;
                        // Disposing a Form disposes its child controls, so the sheet control is
                        // detached first because the window manager still holds it.
                        sheetForm.Controls.Remove(e.Control);
                        return sheetForm.DialogResult;
                    }
                });
                pad.OpenObject(stored.Id);
                pad.SelectedIds = new object[] { stored.Id };
                pad.DialogResult = DialogResult.OK;
                // FinishProcess on the pad must succeed after the sheet handed the order over.
                // CapturingOrderId then names that order.
                Assert.True(pad.FinishProcess());
                Assert.Equal(DialogResult.OK, padResult);
                Assert.Equal(stored.Id, pad.CapturingOrderId);
            }
            // The capture the sheet started is ended through the service after the pad is
            // disposed.
            OrderServiceManager.MyInstance.EndCapture(_admin);
        }

        [Fact]
        public void Capture_AddsWhatWasTyped()
        {
            OrderView order = TestHost.NewOrderWithOperations(_admin, TestHost.NewCustomer(_admin, "Typed").Id);
            // The captured order is set before CaptureForm is built, so the lines it adds go to
            // this order.
            OrderServiceManager.MyInstance.SetCapturedOrder(_admin, order);
            using (Torvozo.CashDeskHost.CaptureForm capture = new Torvozo.CashDeskHost.CaptureForm(_admin))
            {
                capture.Show();
                // DoEvents lets the newly shown form handle its pending messages before its
                // controls are used.
                System.Windows.Forms.Application.DoEvents();
                // The Add button is found by its text among the form's direct child controls.
                Button add = capture.Controls.OfType<Button>().First(b => b.Text == "Add");
                foreach (string[] line in new[] { new[] { "Cap", "3", "5" }, new[] { "Pin", "2", "7" } })
                {
                    // The keys typed reach the fields' text boxes.
                    TestHost.Field<TextBox>(capture, "_product").Text = line[0];
                    TestHost.Field<NumericUpDown>(capture, "_quantity").Controls.OfType<TextBox>().First().Text = line[1];
                    TestHost.Field<NumericUpDown>(capture, "_price").Controls.OfType<TextBox>().First().Text = line[2];
                    add.PerformClick();
                }
            }
            // Total is 3 × 5 + 2 × 7 = 15 + 14 = 29.
            Assert.Equal(29m, ((OrderView)OrderServiceManager.MyInstance.GetFullView(_admin, order.Id)).TotalAmount);
        }

        [Fact]
        public void PaymentSheet_SavesThePaymentOnceItsCustomerAndAmountAreGiven()
        {
            B2CCustomerView customer = TestHost.NewCustomer(_admin, "Payer");
            using (TestHost host = new TestHost())
            using (OrderObjectPadWindowManager pad = new OrderObjectPadWindowManager(_admin))
            {
                // The amount is filled in first, and FinishProcess must fail while the payment
                // still has no customer. After the customer is set, the OK answer lets the save go
                // through.
                host.Then(e =>
                {
                    OrderPayment payment = (OrderPayment)((Torvozo.Application.PropertySheetWindowManager)e.WindowManager).SelectedObjects[0];
                    TestHost.Field<NumericUpDown>(e.Control, "numericUpDownAmount").Value = 45.5m;
                    Assert.False(e.WindowManager.FinishProcess());
                    payment.B2CCustomerId = customer.Id;
                    return DialogResult.OK;
                });
                // A payment is created through the same order pad, and CreateObject returns its
                // id.
                object id = pad.CreateObject(typeof(OrderPayment));

                OrderPaymentView saved = (OrderPaymentView)OrderServiceManager.MyInstance.GetFullView(_admin, (string)id);
                Assert.Equal(45.5m, saved.CurrencyAmount);
                Assert.Equal(customer.Id, saved.B2CCustomerId);
            }
        }

        [Fact]
        public void OrderPaymentAndQuote_SaveDeleteRetrieveClone()
        {
            using (TestHost host = new TestHost())
            using (OrderObjectPadWindowManager pad = new OrderObjectPadWindowManager(_admin))
            {
                // Every window opened during this test is answered with OK.
                host.Then(e => DialogResult.OK);
                Quote quote = (Quote)pad.AddNewObject(typeof(Quote));
                quote.Comment = "First quote";
                quote.Save();
                // Clone yields an Order with its own id. Retrieve reloads the copy, so the comment
                // and IsQuote checked below are the stored values.
                Order copy = (Order)quote.Clone();
                copy.Retrieve();
                Assert.NotEqual(quote.Id, copy.Id);
                Assert.Equal("First quote", copy.Comment);
                Assert.True(((OrderView)OrderServiceManager.MyInstance.GetFullView(_admin, copy.Id)).IsQuote);

                copy.Delete();
                // After Delete, GetFullView returns null for the copy's id.
                Assert.Null(OrderServiceManager.MyInstance.GetFullView(_admin, copy.Id));
                // Reloading the original quote shows that deleting the copy left it unchanged.
                quote.Retrieve();
                Assert.Equal("First quote", quote.Comment);
            }
        }

        [Fact]
        public void MassOrder_CopiesTheOrderAndItsTicketsToTheChosenCustomers_AndReportsTheRefusedOnes()
        {
            // The owner's order has its ticket and the order itself marked Checked. This lets the
            // copy's Unchecked state show that conformity starts over on a mass order.
            B2CCustomerView owner = TestHost.NewCustomer(_admin, "Massowner");
            B2CCustomerView second = TestHost.NewCustomer(_admin, "Masssecond");
            OrderView stored = TestHost.NewOrderWithOperations(_admin, owner.Id, 7m);
            OrderOperationView[] checkedTickets = OrderServiceManager.MyInstance.GetOrderOperations(_admin, stored);
            checkedTickets[0].Items[0].ConformityStatus = OrderConformityStatusEnum.Checked;
            OrderServiceManager.MyInstance.UpdateOrderOperations(_admin, stored, checkedTickets);
            stored.ConformityStatus = OrderConformityStatusEnum.Checked;
            OrderServiceManager.MyInstance.UpdateObject(_admin, stored);
            using (TestHost host = new TestHost())
            using (OrderObjectPadWindowManager pad = new OrderObjectPadWindowManager(_admin))
            {
                // The three answers are queued in the order the windows open. The choice list
                // picks the "MassOrder" item, the customer pad selects both customers, and the
                // report viewer records its title and checks its rows.
                host.Then(e =>
                {
                    Torvozo.PresentationLayer.ControlListData choice = (Torvozo.PresentationLayer.ControlListData)e.Control;
                    choice.Manager.Value = choice.Manager.Items.First(i => i.Id == "MassOrder");
                    return DialogResult.OK;
                });
                host.Then(e =>
                {
                    ((Torvozo.Application.ObjectPadWindowManager)e.WindowManager).SelectedIds = new object[] { owner.Id, second.Id };
                    return DialogResult.OK;
                });
                string reportTitle = null;
                host.Then(e =>
                {
                    ReportViewerControl viewer = (ReportViewerControl)e.Control;
                    reportTitle = e.WindowManager.TitleText;
                    // Exactly one refused row is expected, and its first column names "Massowner".
                    Assert.Equal(1, viewer.ReportDocument.Data.Rows.Count);
                    Assert.Contains("Massowner", (string)viewer.ReportDocument.Data.Rows[0][0]);
                    return DialogResult.OK;
                });
                pad.SelectedIds = new object[] { stored.Id };
                pad.DialogResult = DialogResult.OK;
                Assert.True(pad.FinishProcess());

                // Only the second customer got a copy, so MassOrderIds holds a single id.
                Assert.Equal(1, pad.MassOrderIds.Length);
                OrderView copy = (OrderView)OrderServiceManager.MyInstance.GetFullView(_admin, (string)pad.MassOrderIds[0]);
                Assert.Equal(second.Id, copy.B2CCustomerId);
                // The copy keeps the source total of 7, and both it and its ticket move to the
                // second customer with conformity reset to Unchecked.
                Assert.Equal(7m, copy.TotalAmount);
                Assert.Equal(OrderConformityStatusEnum.Unchecked, copy.ConformityStatus);
                OrderOperationItemView ticket = OrderServiceManager.MyInstance.GetOrderOperations(_admin, copy)[0].Items[0];
                Assert.Equal(second.Id, ticket.B2CCustomerId);
                Assert.Equal(OrderConformityStatusEnum.Unchecked, ticket.ConformityStatus);
                Assert.Equal("Mass order errors", reportTitle);
            }
        }
    }
}

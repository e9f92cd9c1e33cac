// The host's main window: a menu opening the window managers of part 008; it shows every window and
// message box that they ask of their host.
using System;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.CRMApplication;
using Torvozo.CRMServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskHost
{
    /// <summary>
    /// Subscribes to the window managers' static host events in its constructor and, from its menu,
    /// creates one window manager per command and shows it through ShowWindow.
    /// </summary>
    internal class HostForm : Form
    {
        private readonly LoginView _login;

        public HostForm(LoginView login)
        {
            _login = login;
            Text = "Cash desk - " + login.UserName;
            Size = new System.Drawing.Size(800, 500);
            // From here on, any window or message box a window manager asks its host for is shown
            // by ShowWindow or ShowMessageBox of this form.
            SecondaryWindowManager.HostSecondaryWindowRequired += (sender, e) => ShowWindow(e);
            SecondaryWindowManager.HostStandardMessageBoxRequired += (sender, e) => ShowMessageBox(e);

            MenuStrip menu = new MenuStrip();
            ToolStripMenuItem customers = new ToolStripMenuItem("Customers");
            customers.DropDownItems.Add("Customer pad", null, delegate { Open(new B2CCustomerObjectPadWindowManager(_login, false)); });
            customers.DropDownItems.Add("Group pad", null, delegate { Open(new B2CParentsObjectPadWindowManager(_login, null)); });
            customers.DropDownItems.Add("Customer list", null, delegate { Open(CustomerList(_login)); });
            customers.DropDownItems.Add("Fast group wizard", null, delegate { Open(new FastB2CCustomersAdditionalDataWindowManager(_login, null)); });
            customers.DropDownItems.Add("Use a customer's card", null, delegate { UseCard(); });
            ToolStripMenuItem orders = new ToolStripMenuItem("Orders");
            // The order commands go through OpenOrderPad, not Open, so TakeOver runs after each
            // pad closes.
            orders.DropDownItems.Add("All orders", null, delegate { OpenOrderPad(new OrderObjectPadWindowManager(_login)); });
            orders.DropDownItems.Add("Orders of a customer", null, delegate { OpenCustomerOrders(); });
            orders.DropDownItems.Add("Pending orders", null, delegate { OpenOrderPad(new PendingOrderObjectPadWindowManager(_login)); });
            orders.DropDownItems.Add("Pending orders due within 7 days", null, delegate { OpenOrderPad(new PendingOrderObjectPadWindowManager(_login, TimeSpan.FromDays(7))); });
            orders.DropDownItems.Add("Produced orders", null, delegate { OpenOrderPad(new ProducedOrderObjectPadWindowManager(_login)); });
            orders.DropDownItems.Add("Letters and labels", null, delegate { OpenOrderPad(new LabelsOrderObjectPadWindowManager(_login)); });
            // The letter configuration needs its own control as window content, so it has its own
            // method.
            orders.DropDownItems.Add("Letter configuration", null, delegate { OpenLetterConfiguration(); });
            menu.Items.Add(customers);
            menu.Items.Add(orders);
            Controls.Add(new Label { Dock = DockStyle.Fill, TextAlign = System.Drawing.ContentAlignment.MiddleCenter, Text = "Logged in as " + login.UserName + ". Open the CRM windows from the menu." });
            Controls.Add(menu);
            MainMenuStrip = menu;
        }

        private void Open(ISecondaryWindowManager windowManager)
        {
            // The using block disposes the manager as soon as ShowWindow returns.
            using (windowManager)
            {
                ShowWindow(new SecondaryWindowEventArgs(windowManager, null));
            }
        }

        /// <summary>Opens an order pad, then does the cash desk's part for what was done in it.</summary>
        private void OpenOrderPad(BasicOrderObjectPadWindowManager pad)
        {
            // TakeOver runs inside the using block, so the pad's DialogResult and SelectedIds are
            // read before the pad is disposed.
            using (pad)
            {
                ShowWindow(new SecondaryWindowEventArgs(pad, null));
                TakeOver(this, _login, pad);
            }
        }

        /// <summary>
        /// The cash desk's part once an order pad is closed: an order that its sheet handed over is
        /// captured (one added in the produced orders is produced once captured: sold at the desk).
        /// Else what the user accepted: "Deliver" delivers the selected produced orders, "Edit this
        /// order" takes the order into the capture (then produces it when the pad's acceptance was
        /// "Produce reservations"), and "Produce reservations" on several orders produces them.
        /// Orders copied to several customers are left as they are.
        /// </summary>
        internal static void TakeOver(IWin32Window owner, LoginView login, BasicOrderObjectPadWindowManager pad)
        {
            OrderServiceManager orders = OrderServiceManager.MyInstance;
            OrderObjectPadWindowManager orderPad = pad as OrderObjectPadWindowManager;
            OrderView captured = orders.GetCapturedOrder(login);
            // An order already captured is produced after the capture only when the pad that just
            // closed is the produced-orders pad.
            bool produce = captured != null && pad is ProducedOrderObjectPadWindowManager;
            // The user's acceptance counts only when nothing is captured yet, OK was pressed on at
            // least one selection, and an order pad is not holding mass-copy ids.
            if (captured == null && pad.DialogResult == DialogResult.OK && pad.SelectedIds.Length > 0 && (orderPad == null || orderPad.MassOrderIds == null))
            {
                // Only the first selection is fetched; it is used solely by the edit branch, which
                // needs exactly one.
                OrderView chosen = orders.GetFullView(login, (string)pad.SelectedIds[0]) as OrderView;
                if (pad is ProducedOrderObjectPadWindowManager)
                {
                    foreach (object id in pad.SelectedIds)
                    {
                        HelperClass.ShowValidationViewMessage(pad, orders.DeliverOrder(login, (string)id));
                    }
                }
                else if (orderPad != null && pad.SelectedIds.Length == 1 && chosen != null)
                {
                    HelperClass.ShowValidationViewMessage(pad, orders.SetCapturedOrder(login, chosen));
                    // Read back from the service, so the capture below opens only if the order is
                    // now held as captured.
                    captured = orders.GetCapturedOrder(login);
                    // Example: one order picked in the all-orders pad and accepted gives produce
                    // false, so that order is captured and edited but not produced.
                    produce = pad is PendingOrderObjectPadWindowManager;
                }
                else if (pad is PendingOrderObjectPadWindowManager)
                {
                    // Each selected order is produced separately, and each result is shown over
                    // the pad.
                    foreach (object id in pad.SelectedIds)
                    {
                        HelperClass.ShowValidationViewMessage(pad, orders.ProduceOrder(login, (string)id));
                    }
                }
            }
            // The capture opens both for an order captured before the pad closed and for one just
            // taken by the edit branch.
            if (captured != null)
            {
                using (CaptureForm capture = new CaptureForm(login))
                {
                    capture.ShowDialog(owner);
                }
                // Produced with the id read before the capture form opened, once that form has
                // closed and ended the capture.
                if (produce)
                {
                    HelperClass.ShowValidationViewMessage(pad, orders.ProduceOrder(login, captured.Id));
                }
            }
        }

        /// <summary>The cash desk's letter, label, mail and export configuration.</summary>
        private void OpenLetterConfiguration()
        {
            // When ShowWindow returns, the control is disposed first, then the manager.
            using (LetterConfigurationWindowManager configuration = new LetterConfigurationWindowManager(LetterServiceManager.MyInstance.GetLetterConfiguration()))
            using (LetterConfigurationControl control = new LetterConfigurationControl(configuration))
            {
                ShowWindow(new SecondaryWindowEventArgs(configuration, control));
            }
        }

        /// <summary>
        /// The cash desk's sale window: it opens a customer's sheet, whose "use card" hands one of the
        /// customer's cards to the sale and closes the sheet and this window.
        /// </summary>
        private void UseCard()
        {
            string customerId = null;
            using (B2CCustomerObjectPadWindowManager customerPad = new B2CCustomerObjectPadWindowManager(_login, false))
            {
                ShowWindow(new SecondaryWindowEventArgs(customerPad, null));
                if (customerPad.DialogResult == DialogResult.OK && customerPad.SelectedIds.Length == 1)
                {
                    customerId = (string)customerPad.SelectedIds[0];
                }
            }
            if (customerId == null)
            {
                return;
            }
            // The captured card is cleared first, so any id read back after the sale was chosen
            // during this sale.
            CardServiceManager.MyInstance.SetCapturedCardId(_login, null);
            using (Form sale = new Form { Text = "Sale", Size = new System.Drawing.Size(300, 120), StartPosition = FormStartPosition.CenterScreen })
            using (B2CCustomerPropertySheetWindowManager customerWindow = new B2CCustomerPropertySheetWindowManager(_login, customerId, false, true))
            {
                Button open = new Button { Text = "Customer's cards...", Dock = DockStyle.Fill };
                // Each click opens the customer's sheet owned by the sale form, not by this
                // window.
                open.Click += delegate { SecondaryWindowForm.Show(sale, new SecondaryWindowEventArgs(customerWindow, null)); };
                sale.Controls.Add(open);
                sale.ShowDialog(this);
            }
            string cardId = CardServiceManager.MyInstance.GetCapturedCardId(_login);
            // Null when the sale was closed without a card being chosen, in which case nothing is
            // shown.
            if (cardId != null)
            {
                MessageBox.Show("Card " + cardId + " is used for the sale.", Text);
            }
        }

        /// <summary>
        /// Opens the order pad for the one customer picked while the customer pad is still
        /// undisposed; cancelling or picking several opens nothing.
        /// </summary>
        private void OpenCustomerOrders()
        {
            using (B2CCustomerObjectPadWindowManager customerPad = new B2CCustomerObjectPadWindowManager(_login, false))
            {
                ShowWindow(new SecondaryWindowEventArgs(customerPad, null));
                if (customerPad.DialogResult == DialogResult.OK && customerPad.SelectedIds.Length == 1)
                {
                    OpenOrderPad(new OrderObjectPadWindowManager(_login, (string)customerPad.SelectedIds[0], false));
                }
            }
        }

        private void ShowWindow(SecondaryWindowEventArgs e)
        {
            // ActiveForm is the application's active window, so windows opened from another window
            // are owned by it; when the application is not active it is null and this form is the
            // owner.
            SecondaryWindowForm.Show(ActiveForm ?? this, e);
        }

        private static void ShowMessageBox(StandardMessageBoxEventArgs e)
        {
            // Only YesNo maps to Yes and No buttons; any other button set shows OK alone.
            MessageBoxButtons buttons = e.Parameters.StandardMessageBoxButtons == StandardMessageBoxButtons.YesNo ? MessageBoxButtons.YesNo : MessageBoxButtons.OK;
            // Warning and Question keep their icons; any other icon shows as Information.
            MessageBoxIcon icon = e.Parameters.StandardMessageBoxIcon == StandardMessageBoxIcon.Warning ? MessageBoxIcon.Warning
                : e.Parameters.StandardMessageBoxIcon == StandardMessageBoxIcon.Question ? MessageBoxIcon.Question : MessageBoxIcon.Information;
            DialogResult result = MessageBox.Show(e.Parameters.Text, e.Parameters.Caption, buttons, icon);
            // Any answer but Yes or No is reported as Ok.
            e.Result = result == DialogResult.Yes ? StandardMessageBoxButtons.Yes : result == DialogResult.No ? StandardMessageBoxButtons.No : StandardMessageBoxButtons.Ok;
        }

        /// <summary>The customer list, handed the server's customers (groups apart) as the shell does.</summary>
        internal static B2CCustomerListWindowManager CustomerList(LoginView login)
        {
            B2CCustomerServiceManager service = B2CCustomerServiceManager.MyInstance;
            // Each id costs one GetShortView call; the short views go to the list as an object
            // array, in the order the ids come.
            return new B2CCustomerListWindowManager(login, Array.ConvertAll(service.GetObjectIds(login, false), id => (object)service.GetShortView(login, id)));
        }
    }
}

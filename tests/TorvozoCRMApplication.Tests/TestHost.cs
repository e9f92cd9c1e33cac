// Plays the cash-desk shell and its user in the tests: the windows and message boxes that the window
// managers ask of their host are answered by the actions that a test queues.
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using Torvozo.CRMServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Torvozo.CRMApplication.Tests
{
    /// <summary>
    /// Subscribes its handlers to static events of SecondaryWindowManager, so every window or
    /// message box raised anywhere in the process reaches this host until it is disposed; the
    /// assembly attribute above runs tests one at a time, so only one host receives them.
    /// </summary>
    internal sealed class TestHost : IDisposable
    {
        /// <summary>
        /// First in, first out: each window asked for consumes one queued action, in the order the
        /// test called Then.
        /// </summary>
        private readonly Queue<Func<SecondaryWindowEventArgs, DialogResult>> _windowActions = new Queue<Func<SecondaryWindowEventArgs, DialogResult>>();

        public TestHost()
        {
            // The static Login sets the same variable, so a test that logs in without creating a
            // host still gets it.
            Environment.SetEnvironmentVariable("SUITE_RUNTIME", RuntimeFolder);
            SecondaryWindowManager.HostSecondaryWindowRequired += OnWindow;
            SecondaryWindowManager.HostStandardMessageBoxRequired += OnMessageBox;
        }

        public static string RuntimeFolder
        {
            // Climbs five folders from the test binary folder, e.g. C:\r\tests\P\bin\Debug\net48\
            // loses net48, Debug, bin, P and tests, giving C:\r\runtime.
            get { return System.IO.Path.GetFullPath(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../runtime")); }
        }

        /// <summary>
        /// Filled in the order the boxes and windows appear and never cleared, so both lists cover
        /// the host's whole lifetime.
        /// </summary>
        public readonly List<string> Messages = new List<string>();
        public readonly List<string> WindowTitles = new List<string>();
        /// <summary>
        /// Used only for YesNo boxes; any other box is answered Ok whatever this holds.
        /// </summary>
        public StandardMessageBoxButtons Answer = StandardMessageBoxButtons.Yes;

        /// <summary>The user's action on the next window asked for (its result becomes the window's).</summary>
        public void Then(Func<SecondaryWindowEventArgs, DialogResult> action)
        {
            _windowActions.Enqueue(action);
        }

        private void OnWindow(object sender, SecondaryWindowEventArgs e)
        {
            WindowTitles.Add(e.WindowManager.TitleText);
            // With two actions queued, the third window finds the queue empty and is cancelled
            // without running anything.
            DialogResult result = _windowActions.Count > 0 ? _windowActions.Dequeue()(e) : DialogResult.Cancel;
            e.WindowManager.DialogResult = result;
            // Accepting a window runs its FinishProcess, as the window's OK button does.
            if (result == DialogResult.OK && !e.WindowManager.FinishProcess())
            {
                // A FinishProcess that returns false leaves the window cancelled, so a rejected
                // input ends as if the user had backed out.
                e.WindowManager.DialogResult = DialogResult.Cancel;
            }
        }

        private void OnMessageBox(object sender, StandardMessageBoxEventArgs e)
        {
            Messages.Add(e.Parameters.Text);
            // The message text is recorded before the answer, so Messages also lists boxes
            // answered Ok.
            e.Result = e.Parameters.StandardMessageBoxButtons == StandardMessageBoxButtons.YesNo ? Answer : StandardMessageBoxButtons.Ok;
        }

        public void Dispose()
        {
            // The events are static, so without this a later test's windows would still reach this
            // host's queue and lists.
            SecondaryWindowManager.HostSecondaryWindowRequired -= OnWindow;
            SecondaryWindowManager.HostStandardMessageBoxRequired -= OnMessageBox;
        }

        public static LoginView Login(string user)
        {
            Environment.SetEnvironmentVariable("SUITE_RUNTIME", RuntimeFolder);
            return ServerData.Login(user);
        }

        /// <summary>A stored customer with that name.</summary>
        public static B2CCustomerView NewCustomer(LoginView login, string lastName)
        {
            B2CCustomerView customer = B2CCustomerServiceManager.MyInstance.CreateNewB2CCustomer(login, B2CCustomerContactTypeEnum.B2COne);
            customer.LastName = lastName;
            B2CCustomerServiceManager.MyInstance.UpdateObject(login, customer);
            // Read back from the service, so the test sees the customer as stored rather than the
            // object it edited.
            return (B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(login, customer.Id);
        }

        /// <summary>A stored order of the customer with operations captured at the cash desk.</summary>
        public static OrderView NewOrderWithOperations(LoginView login, string customerId, params decimal[] prices)
        {
            OrderView order = OrderServiceManager.MyInstance.CreateNewOrder(login);
            order.B2CCustomerId = customerId;
            OrderServiceManager.MyInstance.UpdateObject(login, order);
            // The order is made the captured one before any operation is added, and EndCapture
            // closes the capture. Each price becomes one line of quantity 1, so prices 10 and 15
            // give two lines.
            OrderServiceManager.MyInstance.SetCapturedOrder(login, order);
            foreach (decimal price in prices)
            {
                OrderOperationView operation = new OrderOperationView { StringRepresentation = "Day pass", UnitPrice = price, Quantity = 1, TaxRate = 20, CurrencyId = "EUR" };
                OrderServiceManager.MyInstance.AddCapturedOperation(login, operation, 1);
            }
            OrderServiceManager.MyInstance.EndCapture(login);
            return (OrderView)OrderServiceManager.MyInstance.GetFullView(login, order.Id);
        }

        /// <summary>Shows the control in a window, so that its lists select as the user's clicks do.</summary>
        public static Form Show(Control control)
        {
            Form form = new Form();
            form.Controls.Add(control);
            form.Show();
            // Handles the messages already queued by showing the form before the test goes on; the
            // caller owns the returned form.
            System.Windows.Forms.Application.DoEvents();
            return form;
        }

        public static T Field<T>(object owner, string name)
        {
            // Finds only non-public instance fields declared on the runtime type; a missing name
            // makes GetField return null and this line throws.
            return (T)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(owner);
        }

        public static object Call(object owner, string name, params object[] arguments)
        {
            // Same lookup for methods; an overloaded name throws AmbiguousMatchException.
            return owner.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(owner, arguments);
        }
    }
}

// The start of part 008. The cash-desk shell that loads the CRM window managers is not here, so this
// short host does its part: it logs in to the CRM server stand-in, shows a window whose menu opens
// the part's window managers, shows the windows they ask for and the message boxes, and captures the
// operations of an order handed over for capture (the shell's sale capture).
using System;
using System.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.CashDeskHost
{
    internal static class Program
    {
        /// <summary>CashDeskHost [user]: logs in as the user (asked for when not given).</summary>
        [STAThread]
        private static int Main(string[] args)
        {
            System.Windows.Forms.Application.EnableVisualStyles();
            string userName = args.Length > 0 ? args[0] : LoginForm.AskUserName();
            if (userName == null)
            {
                return 1;
            }
            LoginView login = ServerData.Login(userName);
            if (login == null)
            {
                MessageBox.Show("Unknown user: " + userName, "Login");
                return 1;
            }
            System.Windows.Forms.Application.Run(new HostForm(login));
            return 0;
        }
    }
}

// The host's login window: the user name to log in with.
using System.Linq;
using System.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.CashDeskHost
{
    /// <summary>
    /// Asks for the user name once, offering the users known to the server as choices.
    /// </summary>
    internal class LoginForm : Form
    {
        private readonly ComboBox _user = new ComboBox { Left = 12, Top = 30, Width = 240 };

        private LoginForm()
        {
            Text = "Cash desk login";
            ClientSize = new System.Drawing.Size(270, 100);
            Controls.Add(new Label { Text = "User:", Left = 12, Top = 10, AutoSize = true });
            // The choices are the keys of the server data's Users section.
            _user.Items.AddRange(ServerData.Section("Users").Select(u => (object)u.Key).ToArray());
            // With no users listed nothing is preselected; the box still takes a typed name.
            if (_user.Items.Count > 0)
            {
                _user.SelectedIndex = 0;
            }
            Button ok = new Button { Text = "Log in", Left = 12, Top = 62, DialogResult = DialogResult.OK };
            Controls.Add(_user);
            Controls.Add(ok);
            AcceptButton = ok;
        }

        /// <summary>The user name entered, or null when the login is cancelled.</summary>
        public static string AskUserName()
        {
            using (LoginForm form = new LoginForm())
            {
                // Closing the window instead of logging in gives null; a typed name is returned as
                // typed, known or not.
                return form.ShowDialog() == DialogResult.OK ? form._user.Text : null;
            }
        }
    }
}

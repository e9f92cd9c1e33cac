// TorvoZo.Windows.Forms: the window managers of the framework. A window manager never shows itself:
// it asks its host (the cash-desk shell, or the window that shows it) through SecondaryWindowRequired.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
    /// <summary>Something that hosts windows: it asks for secondary windows and has a cursor.</summary>
    public interface IWindowManager
    {
        event EventHandler<SecondaryWindowEventArgs> SecondaryWindowRequired;

        Cursor Cursor { get; set; }

        bool UseTouchScreenExtension { get; set; }

        /// <summary>Asks the host to show the window that the arguments describe (modal).</summary>
        void OnSecondaryWindowRequired(SecondaryWindowEventArgs e);

        /// <summary>Asks the host to show a message box and returns the button chosen.</summary>
        StandardMessageBoxButtons ShowStandardMessageBox(StandardMessageBoxEventArgs e);
    }
}

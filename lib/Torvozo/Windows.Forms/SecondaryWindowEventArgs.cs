// TorvoZo.Windows.Forms: the window managers of the framework. A window manager never shows itself:
// it asks its host (the cash-desk shell, or the window that shows it) through SecondaryWindowRequired.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
    public class SecondaryWindowEventArgs : EventArgs
    {
        public SecondaryWindowEventArgs(ISecondaryWindowManager windowManager)
            : this(windowManager, null)
        {
        }

        public SecondaryWindowEventArgs(ISecondaryWindowManager windowManager, Control control)
        {
            WindowManager = windowManager;
            Control = control;
        }

        public ISecondaryWindowManager WindowManager { get; private set; }

        /// <summary>The control to show; null lets the window manager give its own.</summary>
        public Control Control { get; private set; }
    }
}

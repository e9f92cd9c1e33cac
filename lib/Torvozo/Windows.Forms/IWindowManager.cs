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

    /// <summary>A window manager that describes a secondary window.</summary>
    public interface ISecondaryWindowManager : IWindowManager, IDisposable
    {
        Icon TitleIcon { get; set; }
        string TitleText { get; set; }
        string ControlHeader { get; set; }
        Image DefinitionImage { get; set; }
        string DefinitionText { get; set; }
        Size Size { get; set; }
        DialogResult DialogResult { get; set; }
        SecondaryWindowForm.ValidationLayoutEnum ValidationLayout { get; set; }

        /// <summary>The control that the window shows when the request gives none.</summary>
        Control GetContentControl();

        /// <summary>Called when the user accepts the window; false keeps it open.</summary>
        bool FinishProcess();
    }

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

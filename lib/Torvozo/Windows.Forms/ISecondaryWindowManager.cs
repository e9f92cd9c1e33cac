// TorvoZo.Windows.Forms: the window managers of the framework. A window manager never shows itself:
// it asks its host (the cash-desk shell, or the window that shows it) through SecondaryWindowRequired.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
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
}

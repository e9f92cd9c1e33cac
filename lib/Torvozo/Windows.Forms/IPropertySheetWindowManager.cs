// TorvoZo.Windows.Forms: the window that shows a window manager: its definition (image and text) at
// the top, its control in the middle and the validation buttons.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
    /// <summary>Marks the window managers whose window is a property sheet.</summary>
    public interface IPropertySheetWindowManager
    {
    }
}

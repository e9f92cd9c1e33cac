// Torvozo.PresentationLayer: the window manager of a wizard (additional data window): it shows the
// control of the current step and the navigation buttons that EnabledActions allows.
using System;
using System.ComponentModel;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    [Flags]
    public enum EnabledActions4AdditionalDataWindowEnum { None = 0, Back = 1, Finish = 2, Help = 4, Next = 8, Previous = 32, Skip = 64 }
}

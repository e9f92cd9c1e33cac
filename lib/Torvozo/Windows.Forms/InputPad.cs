// TorvoZo.Windows.Forms: the touch-screen pads: input helpers attached beside a control.
using System.ComponentModel;

namespace TorvoZo.Windows.Forms
{
    /// <summary>An input pad (keyboard, date, tree moves) that a touch screen shows for a control.</summary>
    public class InputPad : Component
    {
        public InputPad(string kind)
        {
            Kind = kind;
        }

        public string Kind { get; private set; }

        /// <summary>True when the pad is placed by the caller and not beside the control.</summary>
        public bool CustomLocation { get; set; }
    }
}

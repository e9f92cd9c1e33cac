// TorvoZo.Windows.Forms: attaches the touch-screen pads to controls; the cash desk shows a control's
// pad while the control has the focus.
using System.Collections.Generic;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
    public static class TouchScreenExtension
    {
        private static readonly Dictionary<Control, InputPad> _pads = new Dictionary<Control, InputPad>();
        private static readonly InputPad _defaultPad = new InputPad("Default");

        public static void Add(this Control control)
        {
            Add(control, _defaultPad);
        }

        public static void Add(this Control control, InputPad pad)
        {
            _pads[control] = pad;
        }

        public static void Remove(this Control control)
        {
            _pads.Remove(control);
        }

        /// <summary>The pad attached to the control, or null.</summary>
        public static InputPad GetPad(Control control)
        {
            InputPad pad;
            return _pads.TryGetValue(control, out pad) ? pad : null;
        }
    }
}

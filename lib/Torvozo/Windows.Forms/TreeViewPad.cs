// TorvoZo.Windows.Forms: the touch-screen pads: input helpers attached beside a control.
using System.ComponentModel;

namespace TorvoZo.Windows.Forms
{
    /// <summary>The pad that moves in a tree view on a touch screen.</summary>
    public class TreeViewPad : InputPad
    {
        public TreeViewPad()
            : base("TreeView")
        {
        }
    }
}

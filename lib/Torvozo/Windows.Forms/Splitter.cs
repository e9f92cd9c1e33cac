// TorvoZo.Windows.Forms: a splitter with the images that its look uses.
using System.Drawing;

namespace TorvoZo.Windows.Forms
{
    public class Splitter : System.Windows.Forms.Splitter
    {
        public Image ImageHorizontalDown { get; set; }
        public Image ImageHorizontalUp { get; set; }
        public Image ImageVerticalLeft { get; set; }
        public Image ImageVerticalRight { get; set; }
        public Color ShadowColor { get; set; }
    }
}

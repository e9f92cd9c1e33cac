// TorvoZo.Windows.Forms: a panel around mandatory fields; it shows a red border while Filled is false.
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
    public class MandatoryPanel : Panel
    {
        private bool _filled = true;

        public MandatoryPanel()
        {
            // The two-pixel padding keeps the contained control clear of the two-pixel red border
            // drawn inside the panel's edges.
            Padding = new Padding(2);
        }

        public bool Filled
        {
            get { return _filled; }
            // Invalidate makes the border appear or vanish with the value; the field starts true,
            // so there is no border until Filled is set false.
            set { _filled = value; Invalidate(); }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (!_filled)
            {
                using (Pen pen = new Pen(Color.Red, 2))
                {
                    e.Graphics.DrawRectangle(pen, 1, 1, Width - 2, Height - 2);
                }
            }
        }
    }
}

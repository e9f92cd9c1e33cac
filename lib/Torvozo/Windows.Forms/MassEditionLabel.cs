// TorvoZo.Windows.Forms: the label of a field on a property sheet. When a sheet edits several objects
// at once, a field is saved to all of them only while its label is checked (mass edition).
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
    public class MassEditionLabel : CheckBox
    {
        public MassEditionLabel()
        {
            AutoCheck = false;
            Appearance = Appearance.Normal;
        }

        /// <summary>True when the sheet edits several objects: the label then shows its check box.</summary>
        public bool MassEdition
        {
            get { return AutoCheck; }
            set { AutoCheck = value; }
        }

        protected override void OnPaint(PaintEventArgs pevent)
        {
            if (MassEdition)
            {
                base.OnPaint(pevent);
            }
            else
            {
                pevent.Graphics.Clear(BackColor);
                TextRenderer.DrawText(pevent.Graphics, Text, Font, ClientRectangle, Enabled ? ForeColor : System.Drawing.SystemColors.GrayText, TextFormatFlags.VerticalCenter);
            }
        }
    }
}

// Torvozo.PresentationLayer: the sizes, fonts and pads that the windows share, and the requests that
// a control makes of the window manager of its window.
using System.Drawing;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    public static class PresentationLayerHelper
    {
        public static readonly Size cStandardWindowSize = new Size(800, 600);
        public static readonly Size cSecondaryWindowBigSize = new Size(640, 480);
        public static readonly Size cSecondaryWindowSmallSize = new Size(420, 360);
        public static readonly Font cFont_Family10Bold = new Font(FontFamily.GenericSansSerif, 10f, FontStyle.Bold);

        public static readonly InputPad PadKeyboard = new InputPad("Keyboard");
        public static readonly InputPad PadDateTime = new InputPad("DateTime");

        /// <summary>Asks the window manager of the form (a secondary window) for a window.</summary>
        public static void OnSecondaryWindowRequired(Form form, SecondaryWindowEventArgs e)
        {
            SecondaryWindowForm window = form as SecondaryWindowForm;
            if (window != null)
            {
                window.Manager.OnSecondaryWindowRequired(e);
            }
            else
            {
                new SecondaryWindowManager().OnSecondaryWindowRequired(e);
            }
        }

        public static void ShowSecondaryWindow(IWindowManager owner, SecondaryWindowEventArgs e)
        {
            owner.OnSecondaryWindowRequired(e);
        }

        public static StandardMessageBoxButtons ShowStandardMessageBox(IWindowManager owner, StandardMessageBoxEventArgs e)
        {
            return owner.ShowStandardMessageBox(e);
        }

        /// <summary>Fits a mandatory panel around the control it holds.</summary>
        public static void UpdateMandatoryPanelOnResize(Control control)
        {
            MandatoryPanel panel = control.Parent as MandatoryPanel;
            if (panel != null && !panel.AutoSize)
            {
                panel.Size = new Size(control.Width + panel.Padding.Horizontal, control.Height + panel.Padding.Vertical);
            }
        }
    }
}

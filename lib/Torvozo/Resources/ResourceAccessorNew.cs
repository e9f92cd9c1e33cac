// TorvoZo.Resources: the icons and images of the applications, by resource name. The pictures are
// plain placeholders drawn from the name (a coloured square with the name's initial).
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace TorvoZo.Resources
{
    public class ResourceAccessorNew
    {
        public static readonly ResourceAccessorNew MyInstance = new ResourceAccessorNew();

        protected ResourceAccessorNew()
        {
        }

        public Bitmap GetBitmap(string name)
        {
            return GetBitmap(name, 16, 16);
        }

        /// <summary>
        /// Draws a placeholder square in a colour taken from the name's hash, with the first letter
        /// after the name's last dot, so "Icons.Save" shows "S", and a name without a dot uses its
        /// own first letter. The name needs at least one character after its last dot.
        /// </summary>
        public Bitmap GetBitmap(string name, int width, int height)
        {
            string last = name.Substring(name.LastIndexOf('.') + 1);
            Bitmap bitmap = new Bitmap(Math.Max(width, 1), Math.Max(height, 1));
            using (Graphics graphics = Graphics.FromImage(bitmap))
            {
                graphics.SmoothingMode = SmoothingMode.AntiAlias;
                int hue = Math.Abs(name.GetHashCode());
                // Each channel lies in 60..209; for a hue of 1000000 they are 160 (1000000 % 150 =
                // 100), 126 (6666 % 150 = 66) and 104 (44).
                using (Brush brush = new SolidBrush(Color.FromArgb(255, 60 + hue % 150, 60 + (hue / 150) % 150, 60 + (hue / 22500) % 150)))
                {
                    // The fill leaves a one-pixel margin that stays transparent.
                    graphics.FillRectangle(brush, 1, 1, width - 2, height - 2);
                }
                using (Font font = new Font(FontFamily.GenericSansSerif, Math.Max(height / 2f, 5f), FontStyle.Bold, GraphicsUnit.Pixel))
                {
                    graphics.DrawString(last.Substring(0, 1), font, Brushes.White, width / 5f, height / 6f);
                }
            }
            return bitmap;
        }

        public Icon GetIcon(string name)
        {
            return GetIcon(name, 32, 32);
        }

        public Icon GetIcon(string name, int width, int height)
        {
            using (Bitmap bitmap = GetBitmap(name, width, height))
            {
                // The icon comes from the HICON handle, not from the bitmap, so the bitmap can be
                // disposed once the handle exists.
                return Icon.FromHandle(bitmap.GetHicon());
            }
        }
    }
}

// Stand-in of the cash desk's camera (no camera device is to be had here): a plain simulated camera
// whose frames are the picture file $SUITE_RUNTIME/camera/frame.png when it exists, else a drawn
// frame with the time of the shot. Compiled into the Torvozo framework, which opens it for ControlPhoto.
using System;
using System.Drawing;
using System.IO;

namespace Torvozo.PresentationLayer
{
    internal sealed class Camera : IDisposable
    {
        private Camera()
        {
        }

        public static Camera Open()
        {
            return new Camera();
        }

        public Image GetFrame()
        {
            string file = Path.Combine(Path.Combine(Environment.GetEnvironmentVariable("SUITE_RUNTIME") ?? "runtime", "camera"), "frame.png");
            if (File.Exists(file))
            {
                using (Image picture = Image.FromFile(file))
                {
                    return new Bitmap(picture);
                }
            }
            Bitmap frame = new Bitmap(320, 240);
            using (Graphics graphics = Graphics.FromImage(frame))
            {
                graphics.Clear(Color.SteelBlue);
                graphics.FillEllipse(Brushes.Bisque, 110, 40, 100, 130);
                graphics.DrawString(DateTime.Now.ToString("HH:mm:ss.f"), SystemFonts.DefaultFont, Brushes.White, 8, 8);
            }
            return frame;
        }

        public void Dispose()
        {
        }
    }
}

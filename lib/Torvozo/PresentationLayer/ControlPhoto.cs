// Torvozo.PresentationLayer: takes a customer's photo from the camera of the cash desk (its preview
// runs between StartCamera and StopCamera).
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using Torvozo.Internationalization;

namespace Torvozo.PresentationLayer
{
    /// <summary>
    /// The preview box shows either live camera frames, refreshed by the timer, or a copy of Photo,
    /// and whatever image it holds is disposed when ReplacePreview swaps in the next one.
    /// </summary>
    public class ControlPhoto : UserControl
    {
        private readonly PictureBox _preview = new PictureBox { Dock = DockStyle.Fill, SizeMode = PictureBoxSizeMode.Zoom };
        /// <summary>
        /// A Windows Forms timer ticks on the UI thread, so at 200 ms the preview takes about five
        /// frames per second without touching the box from another thread.
        /// </summary>
        private readonly Timer _timer = new Timer { Interval = 200 };
        private Camera _camera;

        public ControlPhoto(Image photo)
        {
            Photo = photo;
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 34 };
            Button capture = new Button { Text = FrameworkTexts.Get(FrameworkText.Capture), Width = 90 };
            capture.Click += delegate { Capture(); };
            Button delete = new Button { Text = FrameworkTexts.Get(FrameworkText.Delete), Width = 90 };
            delete.Click += delegate { Photo = null; ShowPhoto(); };
            buttons.Controls.Add(capture);
            buttons.Controls.Add(delete);
            // The fill preview is added before the bottom panel, so the panel claims its strip
            // first and the preview fills only what is left.
            Controls.Add(_preview);
            Controls.Add(buttons);
            _timer.Tick += delegate { if (_camera != null) ReplacePreview(_camera.GetFrame()); };
            ShowPhoto();
        }

        /// <summary>The photo taken, or null.</summary>
        public Image Photo { get; private set; }

        public void StartCamera()
        {
            _camera = Camera.Open();
            _timer.Start();
        }

        public void StopCamera()
        {
            // The timer stops before the camera is disposed, so no tick asks a disposed camera for
            // a frame, and the null check lets Capture and then Dispose both call this.
            _timer.Stop();
            if (_camera != null)
            {
                _camera.Dispose();
                _camera = null;
            }
        }

        /// <summary>Takes the camera's current frame as the photo.</summary>
        public void Capture()
        {
            if (_camera == null)
            {
                return;
            }
            Photo = _camera.GetFrame();
            StopCamera();
            ShowPhoto();
        }

        private void ShowPhoto()
        {
            // The preview gets a copy, so disposing it when the next image arrives never disposes
            // Photo itself.
            ReplacePreview(Photo == null ? null : new Bitmap(Photo));
        }

        private void ReplacePreview(Image image)
        {
            Image old = _preview.Image;
            _preview.Image = image;
            if (old != null)
            {
                old.Dispose();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                StopCamera();
                _timer.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}

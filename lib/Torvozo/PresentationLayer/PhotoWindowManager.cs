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
    /// <summary>The window manager of the photo window.</summary>
    public class PhotoWindowManager : TorvoZo.Windows.Forms.SecondaryWindowManager
    {
        public PhotoWindowManager()
        {
            TitleText = FrameworkTexts.Get(FrameworkText.Photo);
        }
    }
}

// TorvoZo.Windows.Forms: the framework's message boxes, asked of the host like windows.
using System;

namespace TorvoZo.Windows.Forms
{
    public class StandardMessageBoxEventArgs : EventArgs
    {
        public StandardMessageBoxEventArgs(string text, string caption)
        {
            Parameters = new StandardMessageBoxParameters { Text = text, Caption = caption, StandardMessageBoxButtons = StandardMessageBoxButtons.Ok };
        }

        public StandardMessageBoxParameters Parameters { get; private set; }

        /// <summary>The button that the user chose (Ok when the box was only shown).</summary>
        public StandardMessageBoxButtons Result { get; set; } = StandardMessageBoxButtons.Ok;
    }
}

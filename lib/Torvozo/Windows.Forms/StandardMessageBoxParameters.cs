// TorvoZo.Windows.Forms: the framework's message boxes, asked of the host like windows.
using System;

namespace TorvoZo.Windows.Forms
{
    public class StandardMessageBoxParameters
    {
        public string Text { get; set; }
        public string Caption { get; set; }
        public StandardMessageBoxIcon StandardMessageBoxIcon { get; set; }
        public StandardMessageBoxButtons StandardMessageBoxButtons { get; set; }
    }
}

// TorvoZo.Windows.Forms: the framework's message boxes, asked of the host like windows.
using System;

namespace TorvoZo.Windows.Forms
{
    public enum StandardMessageBoxButtons { None, Ok, Cancel, Yes, No, YesNo, OkCancel }
}

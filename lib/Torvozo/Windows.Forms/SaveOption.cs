// TorvoZo.Windows.Forms: an object that a property sheet edits and saves.
using System;

namespace TorvoZo.Windows.Forms
{
    public enum SaveOption { None, SetSaved }
}

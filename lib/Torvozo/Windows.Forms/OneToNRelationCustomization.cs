// TorvoZo.Windows.Forms: a list of related objects with add, open and delete buttons. The objects are
// the Tags of the list items; a derived control fills the list and handles the buttons' events.
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
    [Flags]
    public enum OneToNRelationCustomization { None = 0, Delete = 1, Open = 2, Right = 4, Top = 8 }
}

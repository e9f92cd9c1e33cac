// TorvoZo.Windows.Forms: the window that shows a window manager: its definition (image and text) at
// the top, its control in the middle and the validation buttons.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
    /// <summary>The window of a property sheet: the same frame, named apart.</summary>
    public class PropertySheetForm : SecondaryWindowForm
    {
        public PropertySheetForm(ISecondaryWindowManager manager, Control content)
            : base(manager, content)
        {
        }

        /// <summary>Saves the objects of the sheet shown; SetSaved marks them saved.</summary>
        public void SaveStorableObjects(SaveOption option)
        {
            Torvozo.Application.PropertySheetControl sheet = UserControl as Torvozo.Application.PropertySheetControl;
            if (sheet == null || sheet.IsReadOnly)
            {
                return;
            }
            sheet.SaveBoundObjects();
            if (option == SaveOption.SetSaved)
            {
                foreach (IStorableObject storable in sheet.BoundObjects)
                {
                    StorableObject saved = storable as StorableObject;
                    if (saved != null)
                    {
                        saved.SetSaved();
                    }
                }
            }
        }
    }
}

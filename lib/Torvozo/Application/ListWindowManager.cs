// Torvozo.Application: a window listing objects of one type (its names and icon come from the type
// display); the items chosen are handed back when it is accepted.
using System.Linq;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;

namespace Torvozo.Application
{
    public class ListWindowManager : SecondaryWindowManager
    {
        public ListWindowManager(TypeDisplay typeDisplay, object[] items)
            : base(typeDisplay.Icon, typeDisplay.PluralText, string.Empty, typeDisplay.Image, typeDisplay.GlossaryDefinition)
        {
            TypeDisplay = typeDisplay;
            Items = items ?? new object[0];
            SelectedItems = new object[0];
        }

        public TypeDisplay TypeDisplay { get; private set; }
        public object[] Items { get; set; }
        public object[] SelectedItems { get; set; }

        /// <summary>The first item chosen, or null.</summary>
        public object SelectedObject
        {
            get { return SelectedItems.Length > 0 ? SelectedItems[0] : null; }
        }

        public override Control GetContentControl()
        {
            ListBox list = new ListBox { SelectionMode = SelectionMode.MultiExtended };
            list.DoubleClick += delegate { if (Form is SecondaryWindowForm) ((SecondaryWindowForm)Form).Accept(); };
            list.Items.AddRange(Items);
            list.SelectedIndexChanged += delegate { SelectedItems = list.SelectedItems.Cast<object>().ToArray(); };
            return list;
        }
    }
}

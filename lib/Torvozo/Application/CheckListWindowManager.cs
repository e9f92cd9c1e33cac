// Torvozo.Application: a window offering items to tick; the ticked ones are handed back.
using System.Linq;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;

namespace Torvozo.Application
{
    public class CheckListWindowManager : SecondaryWindowManager
    {
        public CheckListWindowManager()
        {
            // Empty arrays keep GetContentControl and Contains from meeting null.
            AvailableItems = new OneToNRelationStruct[0];
            SelectedItems = new OneToNRelationStruct[0];
        }

        public OneToNRelationStruct[] AvailableItems { get; set; }

        public OneToNRelationStruct[] SelectedItems { get; set; }

        public override Control GetContentControl()
        {
            CheckedListBox list = new CheckedListBox { CheckOnClick = true };
            foreach (OneToNRelationStruct item in AvailableItems)
            {
                // An item starts checked when SelectedItems holds an equal one.
                list.Items.Add(item, SelectedItems.Contains(item));
            }
            list.ItemCheck += delegate
            {
                // ItemCheck fires before the check state changes, so CheckedItems is read later
                // through BeginInvoke, once the new state is in place.
                list.BeginInvoke((MethodInvoker)delegate { SelectedItems = list.CheckedItems.Cast<OneToNRelationStruct>().ToArray(); });
            };
            return list;
        }
    }
}

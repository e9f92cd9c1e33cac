// Torvozo.PresentationLayer: the choice of one item of a list attribute (ControlListData shows it).
using System;
using System.Linq;
using System.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.PresentationLayer
{
    public class ListDataControlManager : IListDataControlManager
    {
        public ListDataControlManager(ListAttributeTypeView attribute)
        {
            // Each item is rebuilt as a ListItem, and the default is looked up by Id among these
            // new items, so Value is the very instance the list box holds; ListItem keeps
            // reference equality, so a separate instance would select nothing. A default whose Id
            // is not listed leaves Value null.
            Items = attribute.Items.Select(i => new ListItem(i.Id, i.Text)).ToArray();
            ListItemView preset = attribute.DefaultValue as ListItemView;
            Value = preset == null ? null : Items.FirstOrDefault(i => i.Id == preset.Id);
            ReadOnly = attribute.Restrictions == AttributeValueRestrictionsEnum.ReadOnlyUser;
        }

        public event ValueChangedEventHandler ValueChanged;

        public ListItem[] Items { get; private set; }

        private object _value;

        public object Value
        {
            get { return _value; }
            set
            {
                // The event is raised on each assignment, even of the same item.
                _value = value;
                if (ValueChanged != null)
                {
                    ValueChanged(this, new ValueChangedEventArgs(value));
                }
            }
        }

        public bool ReadOnly { get; private set; }

        public void Dispose()
        {
        }
    }
}

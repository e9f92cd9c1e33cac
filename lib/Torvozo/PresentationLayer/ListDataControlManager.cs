// Torvozo.PresentationLayer: the choice of one item of a list attribute (ControlListData shows it).
using System;
using System.Linq;
using System.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.PresentationLayer
{
    /// <summary>An item of a list as the controls hold it.</summary>
    public class ListItem
    {
        public ListItem(string id, string text)
        {
            Id = id;
            Text = text;
        }

        public string Id { get; private set; }
        public string Text { get; private set; }

        public override string ToString()
        {
            return Text;
        }
    }

    public interface IListDataControlManager : IDisposable
    {
        event ValueChangedEventHandler ValueChanged;

        ListItem[] Items { get; }

        /// <summary>The ListItem chosen, or null.</summary>
        object Value { get; set; }

        bool ReadOnly { get; }
    }

    public class ListDataControlManager : IListDataControlManager
    {
        public ListDataControlManager(ListAttributeTypeView attribute)
        {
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

    /// <summary>Shows the items of a list attribute; a double click chooses one.</summary>
    public class ControlListData : UserControl
    {
        private readonly ListBox _list = new ListBox { Dock = DockStyle.Fill };

        public ControlListData(IListDataControlManager manager)
        {
            Manager = manager;
            _list.Items.AddRange(manager.Items);
            _list.SelectedItem = manager.Value;
            _list.SelectedIndexChanged += delegate { Manager.Value = _list.SelectedItem; };
            _list.DoubleClick += delegate { if (SelectByDoubleClick != null) SelectByDoubleClick(this, EventArgs.Empty); };
            Controls.Add(_list);
        }

        public event EventHandler SelectByDoubleClick;

        public IListDataControlManager Manager { get; private set; }
    }
}

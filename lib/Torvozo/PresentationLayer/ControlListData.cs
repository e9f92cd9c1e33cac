// Torvozo.PresentationLayer: the choice of one item of a list attribute (ControlListData shows it).
using System;
using System.Linq;
using System.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.PresentationLayer
{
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

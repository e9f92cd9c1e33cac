// Torvozo.Application: the control of an object pad: search box, list and function buttons.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.Internationalization;

namespace Torvozo.Application
{
    public class ObjectPadControl : UserControl
    {
        private readonly ObjectPadWindowManager _pad;
        private readonly TextBox _search = new TextBox { Dock = DockStyle.Top };
        private readonly ListView _list = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true, HideSelection = false };
        private readonly FlowLayoutPanel _buttons = new FlowLayoutPanel { Dock = DockStyle.Right, Width = 140, FlowDirection = FlowDirection.TopDown };

        public ObjectPadControl(ObjectPadWindowManager pad)
        {
            _pad = pad;
            // The column is headed by the type's plural text, or by the pad's title when it has no
            // type display.
            _list.Columns.Add(pad.MyTypeDisplay == null ? pad.TitleText : pad.MyTypeDisplay.PluralText, 420);
            // Each keystroke hands the text to the pad and rebuilds the whole list.
            _search.TextChanged += delegate { _pad.SearchText = _search.Text; Reload(); };
            // Each row's Tag holds its object id, so SelectedIds are ids, not rows.
            _list.SelectedIndexChanged += delegate { _pad.SelectedIds = _list.SelectedItems.Cast<ListViewItem>().Select(i => i.Tag).ToArray(); };
            _list.DoubleClick += delegate { Open(); };
            foreach (TypeDisplay type in pad.HandledTypes)
            {
                // Gives each button its own type to create.
                TypeDisplay created = type;
                AddButton(FrameworkTexts.Get(FrameworkText.New) + " " + type.SingularText, delegate
                {
                    object id = _pad.CreateObject(created.Type);
                    // Reselects the new object, or the pad's last updated one when CreateObject
                    // returns null.
                    Reload(id ?? _pad.LastUpdatedObjectId);
                });
            }
            AddButton(FrameworkTexts.Get(FrameworkText.Open), delegate { Open(); });
            AddButton(FrameworkTexts.Get(FrameworkText.Delete), delegate
            {
                if (_pad.SelectedIds.Length > 0)
                {
                    // Only the first selected object is deleted, even when several rows are
                    // selected.
                    _pad.DeleteObject(_pad.SelectedIds[0]);
                    Reload();
                }
            });
            // The Fill list is added first, so docking places the right-hand buttons and the top
            // search box before the list takes the rest.
            Controls.Add(_list);
            Controls.Add(_buttons);
            Controls.Add(_search);
            Reload();
        }

        private void AddButton(string text, EventHandler click)
        {
            Button button = new Button { Text = text, Width = 130, Height = 30 };
            button.Click += click;
            _buttons.Controls.Add(button);
        }

        private void Open()
        {
            if (_pad.SelectedIds.Length > 0)
            {
                object id = _pad.SelectedIds[0];
                _pad.OpenObject(id);
                Reload(id);
            }
        }

        private void Reload(object select = null)
        {
            // Rows are rebuilt from GetObjects on every reload. Only the row whose key equals
            // select ends up selected, and none is selected when select is null.
            _list.Items.Clear();
            foreach (KeyValuePair<object, string> entry in _pad.GetObjects())
            {
                ListViewItem item = new ListViewItem(entry.Value) { Tag = entry.Key };
                _list.Items.Add(item);
                item.Selected = select != null && select.Equals(entry.Key);
            }
        }
    }
}

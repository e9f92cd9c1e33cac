// Torvozo.PresentationLayer: the editor of an object's generic attributes (one field per attribute,
// a list for list attributes); ControlGenericDisplayer shows it. It can offer a "select" action.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    public interface IGenericDisplayerControlManager : IDisposable
    {
        event ValueChangedEventHandler OneValueChanged;

        string Name { get; }
        string SourceId { get; }
        AttributeTypeView[] Attributes { get; }
        bool IsMandatoryDataFilled { get; }
        bool AllowSelection { get; }
        bool EnabledSelection { get; }
        string CustomSelectionToolTipText { get; }

        object GetValue(string attributeTypeId);
        void SetValue(string attributeTypeId, object value);
        bool ValidateValues();
        void Select();
    }

    public class GenericDisplayerControlManager : IGenericDisplayerControlManager
    {
        private readonly Dictionary<string, object> _values = new Dictionary<string, object>();

        public GenericDisplayerControlManager(IWindowManager windowManagerOwner, Dictionary<string, AttributeTypeView> attributes, string name, string sourceId)
        {
            WindowManagerOwner = windowManagerOwner;
            Attributes = attributes == null ? new AttributeTypeView[0] : attributes.Values.ToArray();
            Name = name;
            SourceId = sourceId;
            foreach (AttributeTypeView attribute in Attributes)
            {
                _values[attribute.Id] = attribute.DefaultValue is ListItemView ? (object)((ListItemView)attribute.DefaultValue).Id : attribute.DefaultValue;
            }
        }

        public event ValueChangedEventHandler OneValueChanged;

        /// <summary>Raised when the select action chose an object.</summary>
        public event EventHandler SelectionDone;

        public IWindowManager WindowManagerOwner { get; private set; }
        public string Name { get; private set; }
        public string SourceId { get; private set; }
        public AttributeTypeView[] Attributes { get; private set; }
        public bool AllowSelection { get; set; }
        public bool EnabledSelection { get; set; }
        public string CustomSelectionToolTipText { get; set; }

        /// <summary>Every mandatory list attribute has a value.</summary>
        public bool IsMandatoryDataFilled
        {
            get
            {
                return Attributes.OfType<ListAttributeTypeView>().Where(a => a.IsMandatory).All(a => _values[a.Id] != null && _values[a.Id] as string != string.Empty);
            }
        }

        public object GetValue(string attributeTypeId)
        {
            object value;
            return _values.TryGetValue(attributeTypeId, out value) ? value : null;
        }

        public void SetValue(string attributeTypeId, object value)
        {
            _values[attributeTypeId] = value;
            OnOneValueChanged(new ValueChangedEventArgs(value));
        }

        /// <summary>The values entered, by attribute type id.</summary>
        protected Dictionary<string, AttributeView> GetAttributeViews()
        {
            return _values.ToDictionary(v => v.Key, v => new AttributeView(v.Key, v.Value));
        }

        public virtual bool ValidateValues()
        {
            return IsMandatoryDataFilled;
        }

        public virtual void Select()
        {
        }

        protected void OnSelectionDone(EventArgs e)
        {
            if (SelectionDone != null)
            {
                SelectionDone(this, e);
            }
        }

        protected virtual void OnOneValueChanged(ValueChangedEventArgs e)
        {
            if (OneValueChanged != null)
            {
                OneValueChanged(this, e);
            }
        }

        public void Dispose()
        {
            Dispose(true);
        }

        protected virtual void Dispose(bool disposing)
        {
        }
    }

    /// <summary>Shows a generic displayer: its name, one field per attribute and the select button.</summary>
    public class ControlGenericDisplayer : UserControl
    {
        public ControlGenericDisplayer(IGenericDisplayerControlManager manager)
        {
            Manager = manager;
            TableLayoutPanel table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoSize = true };
            table.Controls.Add(new Label { Text = manager.Name, AutoSize = true, Font = PresentationLayerHelper.cFont_Family10Bold });
            Button select = new Button { Text = "...", Visible = manager.AllowSelection, Enabled = manager.EnabledSelection, Width = 40 };
            select.Click += delegate { manager.Select(); };
            new ToolTip().SetToolTip(select, manager.CustomSelectionToolTipText ?? string.Empty);
            table.Controls.Add(select);
            foreach (AttributeTypeView attribute in manager.Attributes)
            {
                string id = attribute.Id;
                table.Controls.Add(new Label { Text = attribute.Name, AutoSize = true });
                ListAttributeTypeView list = attribute as ListAttributeTypeView;
                if (list != null)
                {
                    ComboBox combo = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 200 };
                    combo.Items.AddRange(list.Items);
                    combo.SelectedItem = list.Items.FirstOrDefault(i => Equals(i.Id, manager.GetValue(id)));
                    combo.SelectedIndexChanged += delegate { manager.SetValue(id, combo.SelectedItem == null ? null : ((ListItemView)combo.SelectedItem).Id); };
                    table.Controls.Add(combo);
                }
                else
                {
                    TextBox text = new TextBox { Width = 200, Text = Convert.ToString(manager.GetValue(id)) };
                    text.TextChanged += delegate { manager.SetValue(id, text.Text); };
                    table.Controls.Add(text);
                }
            }
            Controls.Add(table);
            Height = 30 * (manager.Attributes.Length + 1) + 10;
        }

        public IGenericDisplayerControlManager Manager { get; private set; }
    }
}

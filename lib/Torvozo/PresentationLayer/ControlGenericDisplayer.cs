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
    /// <summary>Shows a generic displayer: its name, one field per attribute and the select button.</summary>
    public class ControlGenericDisplayer : UserControl
    {
        public ControlGenericDisplayer(IGenericDisplayerControlManager manager)
        {
            Manager = manager;
            // The two-column table fills in pairs: the name beside the select button, then each
            // attribute's label beside its editor.
            TableLayoutPanel table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoSize = true };
            table.Controls.Add(new Label { Text = manager.Name, AutoSize = true, Font = PresentationLayerHelper.cFont_Family10Bold });
            // The button is hidden unless selection is allowed and disabled unless it is enabled;
            // a click goes to the manager's Select.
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
                    // The item whose Id equals the current value is selected; with no match the
                    // list starts with nothing selected.
                    combo.SelectedItem = list.Items.FirstOrDefault(i => Equals(i.Id, manager.GetValue(id)));
                    // Attached after the initial selection, so setting it does not write back;
                    // clearing the selection stores null.
                    combo.SelectedIndexChanged += delegate { manager.SetValue(id, combo.SelectedItem == null ? null : ((ListItemView)combo.SelectedItem).Id); };
                    table.Controls.Add(combo);
                }
                else
                {
                    // A null value shows as empty text, and the handler added afterwards writes
                    // every edit back, one change at a time.
                    TextBox text = new TextBox { Width = 200, Text = Convert.ToString(manager.GetValue(id)) };
                    text.TextChanged += delegate { manager.SetValue(id, text.Text); };
                    table.Controls.Add(text);
                }
            }
            Controls.Add(table);
            // Allows 30 pixels per row plus 10: three attributes give 30 × 4 + 10 = 130.
            Height = 30 * (manager.Attributes.Length + 1) + 10;
        }

        public IGenericDisplayerControlManager Manager { get; private set; }
    }
}

// Torvozo.PresentationLayer: shows a generic selector: its displayers one under the other, with the
// add, search and delete functions.
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.Internationalization;

namespace Torvozo.PresentationLayer
{
    public class ControlGenericSelector : UserControl
    {
        /// <summary>
        /// Top-down flow without wrapping stacks one row per displayer and scrolls when they
        /// overflow.
        /// </summary>
        private readonly FlowLayoutPanel _displayers = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, AutoScroll = true, WrapContents = false };

        public ControlGenericSelector(GenericSelectorControlManager manager)
        {
            Manager = manager;
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Top, Height = 34 };
            Button add = new Button { Text = FrameworkTexts.Get(FrameworkText.Add), Width = 90 };
            // Add and Search both call AddNewControlManagers, with false for the fast add and true
            // for the search.
            add.Click += delegate { manager.AddNewControlManagers(false); };
            Button search = new Button { Text = FrameworkTexts.Get(FrameworkText.Search), Width = 90 };
            search.Click += delegate { manager.AddNewControlManagers(true); };
            buttons.Controls.Add(add);
            buttons.Controls.Add(search);
            // Hiding the bar removes only adding and searching; each row's delete button is still
            // shown.
            buttons.Visible = manager.AllowManagement;
            ToolTip toolTip = new ToolTip();
            toolTip.SetToolTip(add, manager.CustomAddFastToolTipText ?? string.Empty);
            toolTip.SetToolTip(search, manager.CustomAddWithSearchToolTipText ?? string.Empty);
            Controls.Add(_displayers);
            Controls.Add(buttons);
            // Every change of the manager's list rebuilds all rows from scratch.
            manager.ControlManagersChanged += delegate { Reload(); };
            Reload();
        }

        public GenericSelectorControlManager Manager { get; private set; }

        private void Reload()
        {
            // Clear drops the old rows without disposing them.
            _displayers.Controls.Clear();
            foreach (IGenericDisplayerControlManager displayer in Manager.ControlManagers)
            {
                // Each delete handler captures its own copy, so it removes the displayer of its
                // own row.
                IGenericDisplayerControlManager current = displayer;
                Panel row = new Panel { Width = 560 };
                // In the 560-pixel row the displayer takes 500 on the left and the delete button
                // 30 on the right.
                ControlGenericDisplayer control = new ControlGenericDisplayer(displayer) { Width = 500, Dock = DockStyle.Left };
                Button delete = new Button { Text = "X", Width = 30, Dock = DockStyle.Right };
                delete.Click += delegate { Manager.DeleteControlManager(current); };
                row.Controls.Add(control);
                row.Controls.Add(delete);
                // The row's height follows the height that the displayer computed from its
                // attribute count.
                row.Height = control.Height;
                _displayers.Controls.Add(row);
            }
        }
    }
}

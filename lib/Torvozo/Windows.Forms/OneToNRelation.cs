// TorvoZo.Windows.Forms: a list of related objects with add, open and delete buttons. The objects are
// the Tags of the list items; a derived control fills the list and handles the buttons' events.
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
    /// <summary>
    /// The list view fills the control and the button panel docks to the top or the right; because
    /// the list is added first, the panel takes its strip before the list fills the rest. Add and
    /// delete each have a cancellable Clicking event before their Clicked event, while open has
    /// only OpenClicked.
    /// </summary>
    public class OneToNRelation : UserControl
    {
        protected ListView listViewSelection = new ListView();
        private readonly FlowLayoutPanel _buttons = new FlowLayoutPanel();
        private readonly Button _buttonAdd = new Button { Text = "+", Width = 30 };
        private readonly Button _buttonOpen = new Button { Text = ">", Width = 30 };
        private readonly Button _buttonDelete = new Button { Text = "-", Width = 30 };
        private OneToNRelationCustomization _customization;

        public OneToNRelation()
        {
            listViewSelection.View = View.Details;
            listViewSelection.FullRowSelect = true;
            listViewSelection.HideSelection = false;
            listViewSelection.Dock = DockStyle.Fill;
            // A double click acts as the open button only while that button is enabled, matching a
            // click, which a disabled button never gives.
            listViewSelection.DoubleClick += delegate { if (AllowOpen) Raise(null, OpenClicked); };
            _buttonAdd.Click += delegate { Raise(AddClicking, AddClicked); };
            _buttonOpen.Click += delegate { Raise(null, OpenClicked); };
            _buttonDelete.Click += delegate { Raise(DeleteClicking, DeleteClicked); };
            _buttons.Controls.AddRange(new Control[] { _buttonAdd, _buttonOpen, _buttonDelete });
            Controls.Add(listViewSelection);
            Controls.Add(_buttons);
            Customization = OneToNRelationCustomization.Right | OneToNRelationCustomization.Open | OneToNRelationCustomization.Delete;
        }

        public event CancelEventHandler AddClicking;
        public event EventHandler AddClicked;
        public event EventHandler OpenClicked;
        public event CancelEventHandler DeleteClicking;
        public event EventHandler DeleteClicked;

        /// <summary>Where the buttons stand and which of them are offered.</summary>
        public OneToNRelationCustomization Customization
        {
            get { return _customization; }
            set
            {
                _customization = value;
                // Only Top is read for placement, so every other value docks the panel to the
                // right with the buttons stacked top down.
                bool top = (value & OneToNRelationCustomization.Top) != 0;
                _buttons.Dock = top ? DockStyle.Top : DockStyle.Right;
                _buttons.FlowDirection = top ? FlowDirection.LeftToRight : FlowDirection.TopDown;
                // Both sizes are set for either dock: docked to the top the width stretches and 32
                // applies, docked to the right the height stretches and 40 applies.
                _buttons.Width = 40;
                _buttons.Height = 32;
                // There is no flag for add, so the add button always stays visible and AllowAdd
                // can only disable it.
                _buttonOpen.Visible = (value & OneToNRelationCustomization.Open) != 0;
                _buttonDelete.Visible = (value & OneToNRelationCustomization.Delete) != 0;
            }
        }

        public bool AllowAdd
        {
            get { return _buttonAdd.Enabled; }
            set { _buttonAdd.Enabled = value; }
        }

        public bool AllowOpen
        {
            get { return _buttonOpen.Enabled; }
            set { _buttonOpen.Enabled = value; }
        }

        public bool AllowDelete
        {
            get { return _buttonDelete.Enabled; }
            set { _buttonDelete.Enabled = value; }
        }

        /// <summary>The objects of the selected items.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public object[] SelectedObjects
        {
            // The Tags come in the order of the list view's selected items.
            get { return listViewSelection.SelectedItems.Cast<ListViewItem>().Select(i => i.Tag).ToArray(); }
            set
            {
                foreach (ListViewItem item in listViewSelection.Items)
                {
                    // Each item is selected exactly when its Tag is in the array, compared with
                    // Equals, and null clears the whole selection.
                    item.Selected = value != null && value.Contains(item.Tag);
                }
            }
        }

        /// <summary>Runs the add, open or delete of the buttons, as a click does.</summary>
        public void PerformAction(OneToNRelationCustomization action)
        {
            if (action == OneToNRelationCustomization.Open)
            {
                Raise(null, OpenClicked);
            }
            else if (action == OneToNRelationCustomization.Delete)
            {
                Raise(DeleteClicking, DeleteClicked);
            }
            else
            {
                // Every other value, None or a combination of flags included, runs add, and unlike
                // a click these calls ignore the Allow properties.
                Raise(AddClicking, AddClicked);
            }
        }

        private void Raise(CancelEventHandler clicking, EventHandler clicked)
        {
            CancelEventArgs cancel = new CancelEventArgs();
            if (clicking != null)
            {
                clicking(this, cancel);
            }
            // All Clicking handlers share one CancelEventArgs, so the Cancel value left after all
            // of them have run decides; when it is true the Clicked event is skipped.
            if (!cancel.Cancel && clicked != null)
            {
                clicked(this, EventArgs.Empty);
            }
        }

    }
}

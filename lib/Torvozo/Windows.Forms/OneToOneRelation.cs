// TorvoZo.Windows.Forms: the relation controls. OneToOneRelation shows one related object, chosen
// from a list of values or through its browse button, with an edit button to open it.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
    /// <summary>
    /// Makes SelectedObjectChanged the designer's default event for this control.
    /// </summary>
    [DefaultEvent("SelectedObjectChanged")]
    public class OneToOneRelation : UserControl
    {
        private readonly ComboBox _comboBox = new ComboBox();
        private readonly Button _buttonBrowse = new Button();
        private readonly Button _buttonEdit = new Button();
        private static readonly string _nullText = string.Empty;
        /// <summary>
        /// True while the code itself changes the combo box, so the index changes it makes raise no
        /// SelectedObjectChanged of their own; SetSelected raises the event once afterwards when
        /// needed.
        /// </summary>
        private bool _filling;

        public OneToOneRelation()
        {
            // The drop-down list style lets the user pick only entries already in the list.
            _comboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            _comboBox.Dock = DockStyle.Fill;
            _comboBox.SelectedIndexChanged += delegate
            {
                if (!_filling)
                {
                    OnSelectedObjectChanged(EventArgs.Empty);
                }
            };
            _buttonBrowse.Dock = DockStyle.Right;
            _buttonBrowse.Width = 26;
            _buttonBrowse.Text = "...";
            // The buttons only raise events; browsing for an object and opening it are left to the
            // handlers.
            _buttonBrowse.Click += delegate { if (BrowseButtonClicked != null) BrowseButtonClicked(this, EventArgs.Empty); };
            _buttonEdit.Dock = DockStyle.Right;
            _buttonEdit.Width = 26;
            _buttonEdit.Text = ">";
            _buttonEdit.Click += delegate { if (EditButtonClicked != null) EditButtonClicked(this, EventArgs.Empty); };
            // The buttons keep a small font of their own, so their marks fit whatever the field's font.
            _buttonBrowse.Font = _buttonEdit.Font = new Font(FontFamily.GenericSansSerif, 7f);
            _buttonBrowse.Padding = _buttonEdit.Padding = Padding.Empty;
            // The combo box is added first, so the right-docked buttons take their places before
            // it fills the rest, and the edit button, added last, sits at the far right.
            Controls.Add(_comboBox);
            Controls.Add(_buttonBrowse);
            Controls.Add(_buttonEdit);
            Height = 24;
        }

        public event EventHandler SelectedObjectChanged;
        public event EventHandler BrowseButtonClicked;
        public event EventHandler EditButtonClicked;

        /// <summary>True when an empty entry is offered besides the values.</summary>
        public bool WithNullObject { get; set; }

        public Image ButtonBrowseImage
        {
            get { return _buttonBrowse.Image; }
            set { _buttonBrowse.Image = value; }
        }

        public Image ButtonEditImage
        {
            get { return _buttonEdit.Image; }
            set { _buttonEdit.Image = value; }
        }

        public bool ButtonBrowseVisible
        {
            get { return _buttonBrowse.Visible; }
            set { _buttonBrowse.Visible = value; }
        }

        public bool ButtonEditVisible
        {
            get { return _buttonEdit.Visible; }
            set { _buttonEdit.Visible = value; }
        }

        public bool UseTouchScreenExtension { get; set; }

        public void ResetButtonBrowseImage()
        {
            ButtonBrowseImage = null;
        }

        public void ResetButtonEditImage()
        {
            ButtonEditImage = null;
        }

        /// <summary>The values offered; the selection stays when it is among them.</summary>
        public void FillValuesList(OneToOneRelationStruct[] values)
        {
            // The selection is read before clearing, since Clear drops it.
            object selected = SelectedObject;
            _filling = true;
            _comboBox.Items.Clear();
            if (WithNullObject)
            {
                // The empty entry is a string, so SelectedObject reads it as null.
                _comboBox.Items.Add(_nullText);
            }
            // A null array is taken as empty.
            foreach (OneToOneRelationStruct value in values ?? new OneToOneRelationStruct[0])
            {
                // A value offered twice (the same object) is listed once.
                if (!_comboBox.Items.Contains(value))
                {
                    _comboBox.Items.Add(value);
                }
            }
            _filling = false;
            // The old selection comes back only if an equal value is still listed; otherwise the
            // empty entry or no entry is selected. Passing false raises no SelectedObjectChanged
            // even when the selection was lost, so with A selected and a new list of B and C the
            // selection silently becomes null.
            SetSelected(selected != null && _comboBox.Items.Contains(selected) ? selected : null, false);
        }

        /// <summary>The chosen OneToOneRelationStruct, or null.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public object SelectedObject
        {
            get { return _comboBox.SelectedItem as OneToOneRelationStruct; }
            set { SetSelected(value, true); }
        }

        private void SetSelected(object value, bool notify)
        {
            object before = SelectedObject;
            _filling = true;
            // Anything that is not a OneToOneRelationStruct, the empty string included, counts as
            // null.
            OneToOneRelationStruct relation = value as OneToOneRelationStruct;
            if (relation == null)
            {
                // Null picks the empty entry when one is offered; otherwise index -1 clears the
                // selection.
                _comboBox.SelectedIndex = WithNullObject && _comboBox.Items.Count > 0 ? 0 : -1;
            }
            else
            {
                int index = _comboBox.Items.IndexOf(relation);
                if (index < 0)
                {
                    // A value not yet listed is appended, so setting SelectedObject can grow the
                    // list.
                    index = _comboBox.Items.Add(relation);
                }
                _comboBox.SelectedIndex = index;
            }
            _filling = false;
            // Only an actual change, compared with Equals, raises the event, so setting the same
            // value again stays silent.
            if (notify && !Equals(before, SelectedObject))
            {
                OnSelectedObjectChanged(EventArgs.Empty);
            }
        }

        /// <summary>
        /// An override that skips this base stops SelectedObjectChanged from being raised.
        /// </summary>
        protected virtual void OnSelectedObjectChanged(EventArgs e)
        {
            if (SelectedObjectChanged != null)
            {
                SelectedObjectChanged(this, e);
            }
        }
    }
}

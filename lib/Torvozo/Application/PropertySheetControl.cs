// Torvozo.Application: the base of the property sheets. A sheet edits the objects bound to it: one
// object in place, or several at once (mass edition: a field is taken over by all of them only when
// its label is checked). The sheet tells its window whether the mandatory data are filled.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.Application
{
    public class PropertySheetControl : UserControl
    {
        protected Panel panelUserControl;
        protected ArrayList boundObjects = new ArrayList();
        private readonly Dictionary<MassEditionLabel, Control> _labelControls = new Dictionary<MassEditionLabel, Control>();
        private readonly Dictionary<Control, PropertyInfo> _controlProperties = new Dictionary<Control, PropertyInfo>();
        private bool _isMandatoryDataFilled = true;

        public PropertySheetControl()
        {
            panelUserControl = new Panel();
            panelUserControl.Dock = DockStyle.Fill;
            Controls.Add(panelUserControl);
        }

        public PropertySheetControl(LoginView login, ObjectPadServiceManager service, TypeDisplay typeDisplay)
            : this()
        {
            Login = login;
            Service = service;
            TypeDisplay = typeDisplay;
        }

        /// <summary>Raised when IsMandatoryDataFilled changes.</summary>
        public event EventHandler MandatoryDataFilledChanged;

        public LoginView Login { get; private set; }
        public ObjectPadServiceManager Service { get; private set; }
        public TypeDisplay TypeDisplay { get; private set; }

        /// <summary>The object that the controls edit.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IStorableObject WorkingObject { get; protected set; }

        /// <summary>True when the window may offer moving to the next/previous object.</summary>
        public bool AllowItemNavigation { get; set; }

        public virtual bool ShowAsModalDialog
        {
            get { return false; }
        }

        public virtual bool IsReadOnly
        {
            get { return false; }
        }

        public bool IsMandatoryDataFilled
        {
            get { return _isMandatoryDataFilled; }
        }

        /// <summary>True while the sheet edits several objects.</summary>
        public bool IsMassEdition
        {
            get { return boundObjects.Count > 1; }
        }

        public IStorableObject[] BoundObjects
        {
            get { return (IStorableObject[])boundObjects.ToArray(typeof(IStorableObject)); }
        }

        /// <summary>Binds the objects to edit and lets the sheet bind its properties.</summary>
        public void Bind(IStorableObject[] objects)
        {
            boundObjects = new ArrayList(objects ?? new IStorableObject[0]);
            if (boundObjects.Count == 0)
            {
                return;
            }
            // A field is editable when its label is enabled and the sheet is not read-only; in mass
            // edition only once its label is checked. The sheet's own binding refines this.
            foreach (KeyValuePair<MassEditionLabel, Control> pair in _labelControls)
            {
                pair.Key.MassEdition = IsMassEdition;
                pair.Key.Checked = false;
                pair.Value.Enabled = pair.Key.Enabled && !IsReadOnly && !IsMassEdition;
            }
            BindProperties();
        }

        protected virtual void BindProperties()
        {
            WorkingObject = boundObjects.Count > 0 ? (IStorableObject)boundObjects[0] : null;
        }

        /// <summary>Saves the bound objects (the base saves each of them).</summary>
        public virtual void SaveBoundObjects()
        {
            foreach (IStorableObject storable in boundObjects)
            {
                storable.Save();
            }
        }

        /// <summary>Pairs a field's label with its control: in mass edition the control is enabled
        /// only while its label is checked.</summary>
        protected void SetLabelControls(MassEditionLabel label, Control control)
        {
            _labelControls[label] = control;
            label.CheckedChanged += delegate
            {
                if (IsMassEdition)
                {
                    control.Enabled = label.Checked;
                }
            };
        }

        /// <summary>Names the property of the working object that a control edits.</summary>
        protected void SetControlProperty(Control control, PropertyInfo property)
        {
            _controlProperties[control] = property;
        }

        /// <summary>The property that a control edits, or null.</summary>
        public PropertyInfo GetControlProperty(Control control)
        {
            PropertyInfo property;
            return _controlProperties.TryGetValue(control, out property) ? property : null;
        }

        /// <summary>No tool strip of a sheet being disposed lays itself out again (its images may
        /// already be released).</summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                SuspendToolStripLayouts(this);
            }
            base.Dispose(disposing);
        }

        private static void SuspendToolStripLayouts(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                if (child is ToolStrip)
                {
                    child.SuspendLayout();
                }
                SuspendToolStripLayouts(child);
            }
        }

        protected void SetMandatoryDataFilled(bool filled)
        {
            if (filled != _isMandatoryDataFilled)
            {
                _isMandatoryDataFilled = filled;
                if (MandatoryDataFilledChanged != null)
                {
                    MandatoryDataFilledChanged(this, EventArgs.Empty);
                }
            }
        }
    }
}

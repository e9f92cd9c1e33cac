// Torvozo.Application: a list of generic displayers (one per member of a group, for example) with the
// functions to add new ones (directly or through a search) and to delete one.
using System;
using System.Collections.Generic;
using System.Linq;
using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;

namespace Torvozo.Application
{
    public class GenericSelectorControlManager : IDisposable
    {
        /// <summary>
        /// Backing list, replaced only through the ControlManagers setter so that the event hooks
        /// stay in step with it.
        /// </summary>
        private List<IGenericDisplayerControlManager> _controlManagers;

        public GenericSelectorControlManager(IWindowManager windowManagerOwner, List<IGenericDisplayerControlManager> controlManagers, string defaultGroupText)
        {
            WindowManagerOwner = windowManagerOwner;
            DefaultGroupText = defaultGroupText;
            // Goes through the setter, so each manager's OneValueChanged is forwarded from the
            // start, and a null list becomes an empty one.
            ControlManagers = controlManagers ?? new List<IGenericDisplayerControlManager>();
        }

        public event ValueChangedEventHandler OneValueChanged;

        /// <summary>Raised when the list of displayers changes.</summary>
        public event EventHandler ControlManagersChanged;

        public IWindowManager WindowManagerOwner { get; private set; }
        public string DefaultGroupText { get; private set; }

        public List<IGenericDisplayerControlManager> ControlManagers
        {
            get { return _controlManagers; }
            set
            {
                if (_controlManagers != null)
                {
                    // Old managers are unhooked first, so a manager kept in the new list ends up
                    // hooked once, not twice.
                    _controlManagers.ForEach(c => c.OneValueChanged -= ControlManager_OneValueChanged);
                }
                _controlManagers = value ?? new List<IGenericDisplayerControlManager>();
                _controlManagers.ForEach(c => c.OneValueChanged += ControlManager_OneValueChanged);
                if (ControlManagersChanged != null)
                {
                    // Raised on every assignment, even when the new list holds the same managers.
                    ControlManagersChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>True when the add, search and delete functions are offered.</summary>
        public bool AllowManagement { get; set; }
        public string CustomAddWithSearchToolTipText { get; set; }
        public string CustomAddFastToolTipText { get; set; }
        public string CustomDeleteToolTipText { get; set; }

        /// <summary>The displayer of the object with that id, or null.</summary>
        public IGenericDisplayerControlManager GetSpecificSubControlManager(string sourceId)
        {
            // When two managers share a SourceId, the first one wins.
            return ControlManagers.FirstOrDefault(c => c.SourceId == sourceId);
        }

        public bool IsMandatoryDataFilled
        {
            // An empty list counts as not filled.
            get { return ControlManagers.Count > 0 && ControlManagers.All(c => c.IsMandatoryDataFilled); }
        }

        private void ControlManager_OneValueChanged(object sender, ValueChangedEventArgs e)
        {
            // Re-raised with this selector as sender, not the inner manager.
            OnOneValueChanged(e);
        }

        public virtual void AddNewControlManagers(bool withSearch)
        {
        }

        public virtual void DeleteControlManager(IGenericDisplayerControlManager controlManager)
        {
            // Assigning a new list runs the setter, which unhooks the removed manager and raises
            // ControlManagersChanged. Every reference to it goes, and a manager not in the list
            // still raises the event.
            ControlManagers = ControlManagers.Where(c => c != controlManager).ToList();
        }

        public virtual bool ValidateValues()
        {
            // All stops at the first false, so managers after a failing one are not validated.
            return ControlManagers.All(c => c.ValidateValues());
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
            // The base Dispose(bool) does nothing, so derived classes release their own resources
            // there.
            Dispose(true);
        }

        protected virtual void Dispose(bool disposing)
        {
        }
    }
}

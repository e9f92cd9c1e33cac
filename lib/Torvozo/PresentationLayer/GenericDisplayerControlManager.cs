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
    /// <summary>
    /// Keeps one value per attribute type id in _values; the display reads and writes them through
    /// GetValue and SetValue, and derived managers override ValidateValues and Select.
    /// </summary>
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
                // A list attribute's default is stored as its item's Id, not as the ListItemView,
                // so a default item with Id "A1" puts "A1" under the attribute's id; other
                // defaults, null included, go in as they are.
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
                // Only mandatory list attributes are checked, and a value fails when it is null or
                // the empty string; a non-string value passes because the as cast yields null,
                // which differs from string.Empty. The constructor put every attribute id in
                // _values, so the indexer finds each one.
                return Attributes.OfType<ListAttributeTypeView>().Where(a => a.IsMandatory).All(a => _values[a.Id] != null && _values[a.Id] as string != string.Empty);
            }
        }

        public object GetValue(string attributeTypeId)
        {
            object value;
            // An unknown id reads as null, the same as a stored null.
            return _values.TryGetValue(attributeTypeId, out value) ? value : null;
        }

        public void SetValue(string attributeTypeId, object value)
        {
            // Any id is accepted, also one outside Attributes, and OneValueChanged is raised on
            // every call, even when the value is unchanged.
            _values[attributeTypeId] = value;
            OnOneValueChanged(new ValueChangedEventArgs(value));
        }

        /// <summary>The values entered, by attribute type id.</summary>
        protected Dictionary<string, AttributeView> GetAttributeViews()
        {
            // Every stored id is included, so ids added only through SetValue produce views as
            // well.
            return _values.ToDictionary(v => v.Key, v => new AttributeView(v.Key, v.Value));
        }

        public virtual bool ValidateValues()
        {
            return IsMandatoryDataFilled;
        }

        /// <summary>
        /// The base does nothing; a derived manager that offers selection does the work here and
        /// reports it with OnSelectionDone.
        /// </summary>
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
}

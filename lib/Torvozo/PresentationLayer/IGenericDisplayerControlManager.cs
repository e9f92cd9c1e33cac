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
}

// Torvozo.PresentationLayer: the choice of one item of a list attribute (ControlListData shows it).
using System;
using System.Linq;
using System.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.PresentationLayer
{
    public interface IListDataControlManager : IDisposable
    {
        event ValueChangedEventHandler ValueChanged;

        ListItem[] Items { get; }

        /// <summary>The ListItem chosen, or null.</summary>
        object Value { get; set; }

        bool ReadOnly { get; }
    }
}

// Torvozo.PresentationLayer: the choice of one item of a list attribute (ControlListData shows it).
using System;
using System.Linq;
using System.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.PresentationLayer
{
    /// <summary>An item of a list as the controls hold it.</summary>
    public class ListItem
    {
        public ListItem(string id, string text)
        {
            Id = id;
            Text = text;
        }

        public string Id { get; private set; }
        public string Text { get; private set; }

        public override string ToString()
        {
            return Text;
        }
    }
}

// TorvoZo.Windows.Forms: how a type of object is shown (names, icon, image, definition).
using System;
using System.Drawing;

namespace TorvoZo.Windows.Forms
{
    public class TypeDisplay
    {
        /// <summary>The display of plain list entries (a list shown with its details).</summary>
        public static readonly TypeDisplay ListViewDetails = new TypeDisplay(typeof(object), string.Empty, string.Empty, null, null, string.Empty);

        public TypeDisplay(Type type, string singularText, string pluralText, Icon icon, Image image, string glossaryDefinition)
        {
            Type = type;
            SingularText = singularText;
            PluralText = pluralText;
            Icon = icon;
            Image = image;
            GlossaryDefinition = glossaryDefinition;
        }

        public Type Type { get; private set; }
        public string SingularText { get; private set; }
        public string PluralText { get; private set; }
        public Icon Icon { get; private set; }
        public Image Image { get; private set; }
        public string GlossaryDefinition { get; private set; }

        public override string ToString()
        {
            return SingularText;
        }
    }
}

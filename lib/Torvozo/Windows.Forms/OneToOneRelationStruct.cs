// TorvoZo.Windows.Forms: the relation controls. OneToOneRelation shows one related object, chosen
// from a list of values or through its browse button, with an edit button to open it.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
    /// <summary>A value offered by a relation control: the object and the text shown.</summary>
    public class OneToOneRelationStruct
    {
        public OneToOneRelationStruct()
            : this(null, string.Empty)
        {
        }

        public OneToOneRelationStruct(object relatedObject, string displayedName)
        {
            RelatedObject = relatedObject;
            DisplayedName = displayedName;
        }

        public object RelatedObject { get; private set; }
        public string DisplayedName { get; private set; }

        public override string ToString()
        {
            return DisplayedName;
        }

        public override bool Equals(object obj)
        {
            OneToOneRelationStruct other = obj as OneToOneRelationStruct;
            return other != null && Equals(Key(other.RelatedObject), Key(RelatedObject));
        }

        public override int GetHashCode()
        {
            object key = Key(RelatedObject);
            return key == null ? 0 : key.GetHashCode();
        }

        private static object Key(object related)
        {
            Torvozo.Services.BaseView view = related as Torvozo.Services.BaseView;
            return view != null ? view.Id : related;
        }
    }
}

// TorvoZo.Windows.Forms: the relation controls. OneToOneRelation shows one related object, chosen
// from a list of values or through its browse button, with an edit button to open it.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
    public class OneToNRelationStruct : OneToOneRelationStruct
    {
        public OneToNRelationStruct(object relatedObject, string text)
            : base(relatedObject, text)
        {
        }
    }
}

// TorvoZo.Windows.Forms: an object that a property sheet edits and saves.
using System;

namespace TorvoZo.Windows.Forms
{
    public abstract class StorableObject : IStorableObject
    {
        public event EventHandler SaveRequired;

        public abstract object UniqueId { get; }

        public bool IsSaveRequired { get; private set; }

        public abstract object Clone();
        public abstract void Save();
        public abstract void Delete();
        public abstract void Retrieve();

        /// <summary>Marks the object as changed and tells the listeners.</summary>
        public void OnSaveRequired(EventArgs e)
        {
            IsSaveRequired = true;
            if (SaveRequired != null)
            {
                SaveRequired(this, e);
            }
        }

        /// <summary>Marks the object as saved.</summary>
        public void SetSaved()
        {
            IsSaveRequired = false;
        }
    }
}

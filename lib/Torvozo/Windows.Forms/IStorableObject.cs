// TorvoZo.Windows.Forms: an object that a property sheet edits and saves.
using System;

namespace TorvoZo.Windows.Forms
{
    public interface IStorableObject : ICloneable
    {
        event EventHandler SaveRequired;

        object UniqueId { get; }

        /// <summary>True while changes wait to be saved.</summary>
        bool IsSaveRequired { get; }

        void Save();
        void Delete();
        void Retrieve();
    }
}

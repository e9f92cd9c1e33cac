// Stand-in of the CRM server (Torvozo.Services): the in-process replacement keeps every view it is
// given in memory and answers from what it holds.
using System;

namespace Torvozo.Services
{
    /// <summary>A full view of a stored object.</summary>
    [Serializable]
    public class BaseView
    {
        public string Id { get; set; }
        public string StringRepresentation { get; set; }

        public override string ToString()
        {
            return StringRepresentation;
        }

        /// <summary>A copy that the caller may change without touching the stored one.</summary>
        public virtual BaseView Copy()
        {
            return (BaseView)MemberwiseClone();
        }
    }

    /// <summary>The short form of a view: its id and names.</summary>
    [Serializable]
    public class ShortView : BaseView
    {
        public ShortView()
        {
        }

        public ShortView(string id, string shortName, string stringRepresentation)
        {
            Id = id;
            ShortName = shortName;
            StringRepresentation = stringRepresentation;
        }

        public string ShortName { get; set; }
    }
}

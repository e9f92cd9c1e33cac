using System.Collections.Generic;

namespace GKDLibCS
{
    /// <summary>
    /// The directory of an RF data carrier: its serial number and the layers written on it.
    /// </summary>
    public class Directory
    {
        public DirectoryDescriptor Descriptor { get; }
        public List<DirectoryEntry> Entries { get; } = new List<DirectoryEntry>();

        public Directory(DirectoryDescriptor descriptor)
        {
            Descriptor = descriptor;
        }
    }
}

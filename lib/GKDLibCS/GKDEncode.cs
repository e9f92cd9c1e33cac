/*
 * Lists a directory's serial number in decimal and as eight uppercase hex digits (255 gives
 * 000000FF), its Luhn check digit and its layer count, as name/value rows for display.
 */
using System.Collections.Generic;

namespace GKDLibCS
{
    public static class GKDEncode
    {
        /// <summary>
        /// The serial number of a data carrier in its usual forms.
        /// </summary>
        public static List<DisplayProperty> GetSerialNumberInfo(Directory directory)
        {
            DirectoryDescriptor d = directory.Descriptor;
            return new List<DisplayProperty>
            {
                new DisplayProperty("Serial number", d.SerialNumber.ToString()),
                new DisplayProperty("Serial number (hex)", d.SerialNumber.ToString("X8")),
                new DisplayProperty("Luhn number", d.LuhnNumber.ToString()),
                new DisplayProperty("Layers", directory.Entries.Count.ToString()),
            };
        }
    }
}

using TorvoZo.Oss.Devices;

namespace GKDLibCS
{
    /// <summary>A keycard reader/coder unit.</summary>
    public abstract class BLLDevice
    {
        /// <summary>
        /// The antenna to read with: inside the transport, or the external one for a ticket held by hand.
        /// </summary>
        public enum ReadingUnit { Internal, External }

        public static ReadingUnit MakeReadingUnit(bool isExternal) => isExternal ? ReadingUnit.External : ReadingUnit.Internal;

        public abstract Directory ReadDirectory(ReadingUnit readingUnit, Bll4.ReadFlags readFlags);
    }
}

namespace GKDLibCS
{
    /// <summary>
    /// What the reader tells about a chip: its type, its serial number and how many layers it can
    /// still take.
    /// </summary>
    public class RFDataCarrierDescriptor
    {
        public byte ChipId;
        public ulong SerialNumber;
        public int FreeLayers;

        public bool CanCodeLayerOnChip
        {
            get { return FreeLayers > 0; }
        }
    }
}

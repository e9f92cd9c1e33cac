namespace GKDLibCS
{
    /// <summary>A coder that writes a changed data carrier back onto the chip.</summary>
    public interface IDataCarrierUpdater
    {
        void UpdateDataCarrier(RFDataCarrier dataCarrier);
    }
}

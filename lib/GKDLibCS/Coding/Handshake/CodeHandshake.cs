using System;

namespace GKDLibCS.Coding.Handshake
{
    /// <summary>Writes the HS2 layer (application 30) on an RF data carrier.</summary>
    public static class CodeHandshake
    {
        public const int ApplicationNumber = 30;

        /// <summary>
        /// Adds the HS2 layer of the company with the data of bm, valid until endValidity. With
        /// deleteExpiredLayers, layers whose validity has ended are taken off first and free room.
        /// </summary>
        public static RFLayer MakeNewLayer(RFDataCarrier dataCarrier, int companyNumber, bool deleteExpiredLayers, bm_HS2 bm, DateTime endValidity)
        {
            if (deleteExpiredLayers)
                dataCarrier.Descriptor.FreeLayers += dataCarrier.Layers.RemoveAll(l => l.EndValidity < DateTime.Now);
            RFLayer layer = new RFLayer { ApplicationNumber = ApplicationNumber, CompanyNumber = companyNumber, Data = bm.ToBytes(), EndValidity = endValidity };
            dataCarrier.Layers.Add(layer);
            dataCarrier.Descriptor.FreeLayers--;
            return layer;
        }
    }
}

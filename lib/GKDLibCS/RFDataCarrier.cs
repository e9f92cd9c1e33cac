using System.Collections.Generic;

namespace GKDLibCS
{
    /// <summary>An RF data carrier (keycard) as read: its descriptor and its layers.</summary>
    public class RFDataCarrier
    {
        public RFDataCarrierDescriptor Descriptor = new RFDataCarrierDescriptor();
        public List<RFLayer> Layers = new List<RFLayer>();
    }
}

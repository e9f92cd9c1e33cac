using System;

namespace GKDLibCS
{
    /// <summary>
    /// One application layer of an RF data carrier: which application and company wrote it, its
    /// data and until when it is valid.
    /// </summary>
    public class RFLayer
    {
        public int ApplicationNumber;
        public int CompanyNumber;
        public byte[] Data = new byte[0];
        public DateTime EndValidity;
    }
}

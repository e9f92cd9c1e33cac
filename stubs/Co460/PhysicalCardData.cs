// STAND-IN: data read from a ticket by the simulated Co460 (see Co460.cs).
using System.Collections.Generic;

namespace TorvoZo.Oss.Devices
{
    public class PhysicalCardData { }

    public class PhysicalCardDataCollection : List<PhysicalCardData> { }

    public class Co460BarcodeBlock : PhysicalCardData
    {
        public byte[] BlockData { get; }
        public Co460BarcodeBlock(byte[] blockData) { BlockData = blockData; }
    }
}

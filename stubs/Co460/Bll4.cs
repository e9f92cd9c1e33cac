// STAND-IN: the Bll4 RF reader of the simulated Co460 (see Co460.cs). It reads the layers of the ticket in the
// transport, or of the ticket held on its external antenna, and keeps a permission table.
using System.Collections.Generic;

namespace TorvoZo.Oss.Devices
{
    public class Bll4
    {
        public enum ReadFlags { NoOptionSelected = 0 }

        /// <summary>One layer (application area) of an RF ticket.</summary>
        public class Layer
        {
            public int LayerNumber;
            public int ApplicationNumber;
            public int CompanyNumber;
            public byte[] Data;
        }

        private readonly Co460 _co460;
        public string FirmwareVersion = "Bll4 1.05";
        /// <summary>Company numbers whose layers the reader may write.</summary>
        public readonly List<int> PermissionTable = new List<int> { 1 };

        public Bll4(Co460 co460) { _co460 = co460; }

        public Co460.Ticket ReadTicket(bool external, ReadFlags flags)
        {
            _co460.CheckOpen();
            if (external) return _co460.ExternalTicket;
            if (_co460.CurrentTicket == null) throw new DeviceException(DeviceErrorCode.NoTicket, "No ticket in the reader");
            return _co460.CurrentTicket;
        }

        public void ClearPermissionTable()
        {
            _co460.CheckOpen();
            PermissionTable.Clear();
        }
    }
}

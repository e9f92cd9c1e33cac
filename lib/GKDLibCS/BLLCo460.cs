using System;
using TorvoZo.Oss.Devices;

namespace GKDLibCS
{
    /// <summary>
    /// The Bll4 reader of a Co460 printer-encoder.
    /// </summary>
    public class BLLCo460 : BLLDevice, IDisposable
    {
        private Bll4 _bll4;

        public BLLCo460(Co460 co460)
        {
            _bll4 = (Bll4)co460.Bll4Device;
        }

        public override Directory ReadDirectory(ReadingUnit readingUnit, Bll4.ReadFlags readFlags)
        {
            Co460.Ticket ticket = _bll4.ReadTicket(readingUnit == ReadingUnit.External, readFlags);
            var directory = new Directory(new DirectoryDescriptor(ticket.SerialNumber));
            foreach (Bll4.Layer layer in ticket.Layers)
            {
                directory.Entries.Add(new DirectoryEntry { LayerNumber = layer.LayerNumber, ApplicationNumber = layer.ApplicationNumber, CompanyNumber = layer.CompanyNumber });
            }
            return directory;
        }

        public void Dispose()
        {
            _bll4 = null;
        }
    }
}

/*
 * Reads a ticket through the Bll4 unit of a Co460 and turns it either into a directory of layer
 * numbers or into an RF data carrier with each layer's data. ReadDataCarrier keeps the ticket it
 * read, and UpdateDataCarrier only accepts a carrier with that ticket's serial number, so
 * ReadDataCarrier must be called first. ReadDirectory does not keep its ticket.
 */
using System;
using TorvoZo.Oss.Devices;

namespace GKDLibCS
{
    /// <summary>
    /// The Bll4 reader of a Co460 printer-encoder.
    /// </summary>
    public class BLLCo460 : BLLDevice, IDisposable, IDataCarrierUpdater
    {
        private Bll4 _bll4;

        public BLLCo460(Co460 co460)
        {
            // Casts the device's Bll4Device, so a device of any other type throws
            // InvalidCastException here.
            _bll4 = (Bll4)co460.Bll4Device;
        }

        public override Directory ReadDirectory(ReadingUnit readingUnit, Bll4.ReadFlags readFlags)
        {
            // ReadTicket is passed true only when the external antenna is asked for.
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

        /// <summary>Layers an ISO 14443 keycard of the Bll4 holds.</summary>
        private const int ChipLayers = 4;
        private Co460.Ticket _readTicket;

        /// <summary>Reads the keycard as a data carrier (MIFARE chip, serial number, layers with their data).</summary>
        public RFDataCarrier ReadDataCarrier(ReadingUnit readingUnit, Bll4.ReadFlags readFlags)
        {
            _readTicket = _bll4.ReadTicket(readingUnit == ReadingUnit.External, readFlags);
            var dataCarrier = new RFDataCarrier();
            dataCarrier.Descriptor.ChipId = 1;
            dataCarrier.Descriptor.SerialNumber = _readTicket.SerialNumber;
            // Free room is the four chip layers minus those read: three layers leave 1, and more
            // than four gives a negative count, which makes CanCodeLayerOnChip false.
            dataCarrier.Descriptor.FreeLayers = ChipLayers - _readTicket.Layers.Count;
            // A layer without data gets an empty array, so Data is never null in the result.
            foreach (Bll4.Layer layer in _readTicket.Layers)
                dataCarrier.Layers.Add(new RFLayer { ApplicationNumber = layer.ApplicationNumber, CompanyNumber = layer.CompanyNumber, Data = layer.Data ?? new byte[0] });
            return dataCarrier;
        }

        /// <summary>Writes the layers of the data carrier last read back onto its keycard.</summary>
        public void UpdateDataCarrier(RFDataCarrier dataCarrier)
        {
            // Throws NoTicket when nothing has been read yet or when the carrier belongs to
            // another card.
            if (_readTicket == null || _readTicket.SerialNumber != dataCarrier.Descriptor.SerialNumber)
                throw new DeviceException(DeviceErrorCode.NoTicket, "The keycard was not read before writing");
            _readTicket.Layers.Clear();
            // Layers are renumbered from 1 in the carrier's list order, because Count+1 is taken
            // before each Add, so three layers get 1, 2 and 3. EndValidity is not carried over.
            foreach (RFLayer layer in dataCarrier.Layers)
                _readTicket.Layers.Add(new Bll4.Layer { LayerNumber = _readTicket.Layers.Count + 1, ApplicationNumber = layer.ApplicationNumber, CompanyNumber = layer.CompanyNumber, Data = layer.Data });
        }
    }
}

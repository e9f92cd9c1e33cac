using System;
using System.IO;
using GBasic;
using GBasicCS;
using GDevice;
using GDeclaration = GDevice.GDeclaration;
using TorvoZo.Oss.Devices;
using TransportPosition = TorvoZo.Oss.Devices.Co460.TransportPosition;
using CodingOptions = TorvoZo.Oss.Devices.Co460.CodingOptions;
using CodingErrorOption = TorvoZo.Oss.Devices.Co460.CodingErrorOption;
using SensorFlags = TorvoZo.Oss.Devices.Co460.SensorFlags;
using UtilisationBits = TorvoZo.Oss.Devices.Co460.UtilisationBits;
using EPrinterType = GDevice.GDeclaration.EPrinterType;
using ERequestStatus = GDevice.GDeclaration.ERequestStatus;

namespace GDrvCoUnlimited
{
    /// <summary>
    /// Driver of the Coder Unlimited ticket printer-encoders (Co460 family). Its settings are kept in
    /// ini\GDrvCoUnlimited.ini and its texts in msg\GDrvCoUnlimited.msg of the runtime folder.
    /// </summary>
    public class GGDrvCoUnlimited : IFirmwareUpdatable
    {
        public Co460 co460 = new Co460();
        internal GConfig _config;
        private UtilisationBits _utilisation;
        private PaperSourceMgr _paperSourceMgr;

        public GPrinter Printer { get; }

        public GGDrvCoUnlimited(GPrinter printer)
        {
            Printer = printer;
            GGlobal.MMessage.Init(Path.Combine(GGlobal.GB.GPath, "msg", "GDrvCoUnlimited.msg"));
            _config = new GConfig(Path.Combine(GGlobal.GB.GPath, "ini", "GDrvCoUnlimited.ini"), true);
        }

        /// <summary>
        /// Opens the connection to the coder, trying up to retries times, reads its presence bits and
        /// sends it the saved configuration.
        /// </summary>
        public void ConnectCoder(int retries)
        {
            for (int i = 1; ; i++)
            {
                try
                {
                    co460.Close();
                    co460.Open();
                    break;
                }
                catch (DeviceException e)
                {
                    GGlobal.Trace(TraceLevel.Warning, "Connection {0}/{1} failed: {2}", i, retries, e.Message);
                    if (i >= retries) throw;
                }
            }
            RescanUtilisation();
            SendConfiguration(new GParam(_config));
            _paperSourceMgr = new PaperSourceMgr(this, IsPresent(UtilisationBits.BatchCutter));
        }

        /// <summary>
        /// Connects the coder when it is not connected yet and tells its state.
        /// </summary>
        public DevStatusAndInfo ConnectCo460(int retries)
        {
            try
            {
                if (!co460.IsOpen)
                {
                    ConnectCoder(retries);
                }
                return new DevStatusAndInfo(ERequestStatus.Success, co460.FirmwareVersion);
            }
            catch (Exception e)
            {
                return new DevStatusAndInfo(e);
            }
        }

        public void RescanUtilisation()
        {
            _utilisation = co460.ReadUtilisation();
        }

        public bool IsPresent(UtilisationBits bits) => (_utilisation & bits) == bits;

        public bool IsCoderUnlimited1Sor3S =>
            Printer.PrinterTypeCode == EPrinterType.GCoderUnlimited1S || Printer.PrinterTypeCode == EPrinterType.GCoderUnlimited3S;

        public bool IsBarCodeReaderPresent => IsPresent(UtilisationBits.BarCodeReader);

        public string GetVersionString() =>
            Printer.PrinterType.Label + ": " + co460.FirmwareVersion + ", RF " + ((Bll4)co460.Bll4Device).FirmwareVersion + ", " + _utilisation;

        public string GetFirmwareFilenameFilter() => "Firmware (*.bin)|*.bin";

        public bool UpdateFirmware(GFirmwareUpdate firmware)
        {
            try
            {
                co460.LoadFirmware(firmware.Version, firmware.Image);
                RescanUtilisation();
                return true;
            }
            catch (DeviceException e)
            {
                GGlobal.Trace(TraceLevel.Error, "Firmware {0}: {1}", firmware.FileName, e.Message);
                return false;
            }
        }

        /// <summary>
        /// Erases the thermo-rewrite ticket waiting in Recycle: a write pass with no image drawn, that
        /// leaves the ticket at destPos.
        /// </summary>
        public void EraseTicketThermoRewrite(GData.PrintParameters printParameters, TransportPosition destPos)
        {
            co460.StartTicketDataDownload(sourcePos: TransportPosition.Recycle, destPos: destPos);
            co460.WriteCard(SensorFlags.NoOptionSelected, CodingOptions.NoOptionSelected, CodingErrorOption.NoOptionSelected,
                (byte)printParameters.EraseTime, (byte)printParameters.Pressure, (byte)printParameters.FastEraseTime);
        }

        internal void SendConfiguration(GParam param)
        {
            co460.Configure(param.ReadInfraredBarCode, param.HiSpeedEject);
        }

        /// <summary>
        /// Brings a ticket from the paper source to the coder or the RF position.
        /// </summary>
        public void GetTicket(GDeclaration.EPaperSource paperSource, int batchNumOrder, int batchQuantity, bool optimizeLeporelloBatch)
        {
            _paperSourceMgr.GetTicket(paperSource, batchNumOrder, batchQuantity, optimizeLeporelloBatch);
        }

        public bool IsAutoRecycle(GDeclaration.EPaperSource paperSource) => new GParam(_config).IsAutoRecycle(paperSource);
    }
}

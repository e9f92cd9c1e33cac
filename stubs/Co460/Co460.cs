// STAND-IN: TorvoZo.Oss.Devices, the device layer of the Co460 ticket printer-encoder, which can't be had here.
// A simulated device in memory: stackers and fanfolds holding tickets, one ticket moving through the transport,
// presence bits, firmware versions, a test pattern printed on the ticket, pre-printed barcodes and the Bll4 RF
// reader (Bll4.cs). Only the members that the suite calls, plus a few to load the simulated stock.
using System;
using System.Collections.Generic;

namespace TorvoZo.Oss.Devices
{
    public class Co460
    {
        /// <summary>Positions of the transport. Both spellings used by the callers name the same position.</summary>
        public enum TransportPosition
        {
            NoPosition = 0,
            PrintUnit = 1, Coder = PrintUnit,
            Recycle = 2,
            RecycleRetraction = 3,
            Output = 4,
            RF = 5,
            MotorEntrance = 6,
            Stacker1 = 7, Stack1 = Stacker1,
            Stacker2 = 8, Stack2 = Stacker2,
            Stacker3 = 9, Stack3 = Stacker3,
            MotorizedLeporello = 10, Leporello1 = MotorizedLeporello,
            MotorizedLeporello2 = 11, Leporello2 = MotorizedLeporello2,
            Unknown = 255,
        }

        [Flags] public enum TransportOptions { NoOptions = 0, NoOptionsSelected = 0, NoCut = 1, Play = 2 }
        [Flags] public enum CodingOptions { None = 0, NoOptionSelected = 0, ForceCutting = 1, ForceEject = 2, Metamorphosis = 4 }
        public enum CodingErrorOption { NoOptionSelected = 0 }
        [Flags] public enum SensorFlags { NoOptionSelected = 0, IR = 1 }
        public enum CleanOutOptions { NoOptionsSelected = 0 }
        [Flags] public enum UtilisationBits
        {
            None = 0, Recyclage = 1, MotorizedLeporello = 2, MotorizedLeporello2 = 4, MotorizedLeporello3 = 8,
            AutomaticPickup = 16, AP = 32, BarCodeReader = 64, BatchCutter = 128,
        }

        /// <summary>Where the ticket inside the device is.</summary>
        public class CardPositions
        {
            public readonly TransportPosition TicketPosition;
            public CardPositions(TransportPosition ticketPosition) { TicketPosition = ticketPosition; }
            public static bool IsTicketInReadPosition(CardPositions pos) =>
                pos.TicketPosition != TransportPosition.NoPosition && !IsTicketInLeporello1Position(pos) && !IsTicketInLeporello2Position(pos);
            public static bool IsTicketInLeporello1Position(CardPositions pos) => pos.TicketPosition == TransportPosition.Leporello1;
            public static bool IsTicketInLeporello2Position(CardPositions pos) => pos.TicketPosition == TransportPosition.Leporello2;
        }

        /// <summary>One ticket of the simulated stock.</summary>
        public class Ticket
        {
            public uint SerialNumber;
            public TransportPosition Position;
            /// <summary>Where the ticket was taken from (a stack, a fanfold, the front).</summary>
            public TransportPosition Source;
            public byte[] Barcode;
            public string Print;
            public bool Cut = true;
            public readonly List<Bll4.Layer> Layers = new List<Bll4.Layer>();
        }

        private readonly int[] _stack = { 10, 10, 10 };
        private readonly bool[] _doubleFeed = new bool[3];
        private readonly int[] _fanfold = { 100, 100 };
        /// <summary>Keeps the serial number last given (SUITE_SCRATCH, else the temp folder), so that no run gives one again.</summary>
        private static readonly string SerialFile = System.IO.Path.Combine(Environment.GetEnvironmentVariable("SUITE_SCRATCH") ?? System.IO.Path.GetTempPath(), "Co460.serial");
        private static readonly object SerialLock = new object();
        private string _pendingImage;
        private bool _downloading;
        private readonly Bll4 _bll4;

        public UtilisationBits Utilisation = UtilisationBits.Recyclage | UtilisationBits.MotorizedLeporello | UtilisationBits.MotorizedLeporello2
            | UtilisationBits.MotorizedLeporello3 | UtilisationBits.AutomaticPickup | UtilisationBits.AP | UtilisationBits.BarCodeReader | UtilisationBits.BatchCutter;
        public string FirmwareVersion = "Co460 2.14";
        public bool IsOpen { get; private set; }
        public bool InfraredBarCode { get; private set; }
        public bool HiSpeedEject { get; private set; }
        /// <summary>The ticket inside the transport, null when there is none.</summary>
        public Ticket CurrentTicket { get; private set; }
        /// <summary>The ticket held by hand on the external antenna (retraction slot).</summary>
        public Ticket ExternalTicket { get; private set; }
        public readonly List<Ticket> Ejected = new List<Ticket>();

        public Co460()
        {
            _bll4 = new Bll4(this);
            ExternalTicket = NewTicket(TransportPosition.RecycleRetraction);
        }

        public object Bll4Device => _bll4;

        public void Open() { IsOpen = true; }
        public void Close() { IsOpen = false; }

        public UtilisationBits ReadUtilisation() { CheckOpen(); return Utilisation; }

        public void Configure(bool infraredBarCode, bool hiSpeedEject)
        {
            CheckOpen();
            InfraredBarCode = infraredBarCode;
            HiSpeedEject = hiSpeedEject;
        }

        public void LoadFirmware(string version, byte[] image)
        {
            CheckOpen();
            if (image == null || image.Length == 0)
                throw new DeviceException(DeviceErrorCode.FirmwareInvalid, "Firmware image is empty");
            FirmwareVersion = version;
        }

        /// <summary>Simulated stock: sets the ticket count of a stacker.</summary>
        public void LoadTickets(TransportPosition stacker, int count) { _stack[StackIndex(stacker)] = count; }
        public int TicketCount(TransportPosition stacker) => _stack[StackIndex(stacker)];
        /// <summary>Simulated fault: the next feed from this stacker takes two tickets at once.</summary>
        public void SimulateDoubleFeed(TransportPosition stacker) { _doubleFeed[StackIndex(stacker)] = true; }

        public CardPositions GetCardPositions() => new CardPositions(CurrentTicket?.Position ?? TransportPosition.NoPosition);

        public void Transport(TransportPosition sourcePos, TransportPosition destPos) => Transport(sourcePos, destPos, TransportOptions.NoOptions);

        public void Transport(TransportPosition sourcePos, TransportPosition destPos, TransportOptions options)
        {
            CheckOpen();
            Ticket ticket = TakeTicket(sourcePos);
            if (sourcePos == TransportPosition.Leporello1 || sourcePos == TransportPosition.Leporello2)
                ticket.Cut = (options & TransportOptions.NoCut) == 0;
            ticket.Position = destPos;
        }

        public void StartTicketDataDownload(TransportPosition sourcePos, TransportPosition destPos)
        {
            Transport(sourcePos, destPos);
            _pendingImage = null;
            _downloading = true;
        }

        public void DrawTestPattern(byte pattern)
        {
            if (!_downloading) throw new DeviceException(DeviceErrorCode.NoDownload, "No ticket data download started");
            _pendingImage = pattern == 0 ? "Test pattern: version " + FirmwareVersion : "Test pattern " + pattern;
        }

        /// <summary>Prints the downloaded image on the ticket; with no image drawn the pass only erases.</summary>
        public void WriteCard(SensorFlags sensors, CodingOptions coding, CodingErrorOption errorOption, byte heatingTime, byte pressure, byte fastEraseTime)
        {
            CheckOpen();
            if (!_downloading) throw new DeviceException(DeviceErrorCode.NoDownload, "No ticket data download started");
            _downloading = false;
            CurrentTicket.Print = _pendingImage;
            if ((coding & CodingOptions.ForceEject) != 0) CleanOut(TransportPosition.NoPosition, CleanOutOptions.NoOptionsSelected, false);
        }

        /// <summary>Takes the ticket out of the transport: to the exit, or into the recycle box.</summary>
        public void CleanOut(TransportPosition position, CleanOutOptions options, bool recycle)
        {
            CheckOpen();
            if (CurrentTicket == null) return;
            if (!recycle) Ejected.Add(CurrentTicket);
            CurrentTicket.Position = TransportPosition.NoPosition;
            CurrentTicket = null;
        }

        public PhysicalCardDataCollection ReadCardData(TransportPosition position, SensorFlags sensors, Bll4.ReadFlags flags)
        {
            Transport(TransportPosition.PrintUnit, position);
            var data = new PhysicalCardDataCollection();
            if (CurrentTicket.Barcode != null) data.Add(new Co460BarcodeBlock(CurrentTicket.Barcode));
            return data;
        }

        private Ticket TakeTicket(TransportPosition sourcePos)
        {
            switch (sourcePos)
            {
                case TransportPosition.Stacker1:
                case TransportPosition.Stacker2:
                case TransportPosition.Stacker3:
                    CheckEmptyTransport();
                    int i = StackIndex(sourcePos);
                    if (_stack[i] == 0) throw new DeviceException(DeviceErrorCode.StackEmpty, sourcePos + " is empty");
                    if (_doubleFeed[i])
                    {
                        _doubleFeed[i] = false;
                        throw new DeviceException(DeviceErrorCode.StackDoubleFeed, "Double feed from " + sourcePos);
                    }
                    _stack[i]--;
                    return CurrentTicket = NewTicket(sourcePos);
                case TransportPosition.Leporello1:
                case TransportPosition.Leporello2:
                    CheckEmptyTransport();
                    int f = sourcePos == TransportPosition.Leporello1 ? 0 : 1;
                    if (_fanfold[f] == 0) throw new DeviceException(DeviceErrorCode.StackEmpty, sourcePos + " is empty");
                    _fanfold[f]--;
                    return CurrentTicket = NewTicket(sourcePos);
                default:
                    if (CurrentTicket != null) return CurrentTicket;
                    // A ticket put in by hand at the front entrance.
                    if (sourcePos == TransportPosition.PrintUnit || sourcePos == TransportPosition.MotorEntrance)
                        return CurrentTicket = NewTicket(sourcePos);
                    throw new DeviceException(DeviceErrorCode.NoTicket, "No ticket at " + sourcePos);
            }
        }

        private void CheckEmptyTransport()
        {
            if (CurrentTicket != null) throw new DeviceException(DeviceErrorCode.TicketInside, "A ticket is already in the transport at " + CurrentTicket.Position);
        }

        private Ticket NewTicket(TransportPosition pos)
        {
            uint serial = NextSerial();
            return new Ticket { SerialNumber = serial, Position = pos, Source = pos, Barcode = System.Text.Encoding.ASCII.GetBytes(serial.ToString("D10")) };
        }

        private static uint NextSerial()
        {
            lock (SerialLock)
            {
                uint serial = System.IO.File.Exists(SerialFile) ? uint.Parse(System.IO.File.ReadAllText(SerialFile)) + 1 : 4600001;
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(SerialFile));
                System.IO.File.WriteAllText(SerialFile, serial.ToString());
                return serial;
            }
        }

        private static int StackIndex(TransportPosition stacker) => (int)stacker - (int)TransportPosition.Stacker1;

        internal void CheckOpen()
        {
            if (!IsOpen) throw new DeviceException(DeviceErrorCode.NotConnected, "Co460 not connected");
        }
    }
}

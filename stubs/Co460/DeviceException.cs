// STAND-IN: errors of the simulated Co460 (see Co460.cs).
using System;

namespace TorvoZo.Oss.Devices
{
    public enum DeviceErrorCode { None, NotConnected, StackEmpty, StackDoubleFeed, NoTicket, TicketInside, NoDownload, FirmwareInvalid }

    public class DeviceException : Exception
    {
        public DeviceErrorCode Error { get; }
        public DeviceException(DeviceErrorCode error, string message) : base(message) { Error = error; }
    }
}

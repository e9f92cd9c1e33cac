using System;
using System.Globalization;

namespace GKDLibCS.Coding.Handshake
{
    /// <summary>
    /// The HS2 data written on a keycard layer or printed as a paper ticket's QR code: 11 bytes,
    /// shown as a 22-character hexadecimal barcode string. Byte order: issuer (1), company (2),
    /// cash desk (1), ticket/control number (3), product category, person category, validity type,
    /// validity type number (1 each).
    /// </summary>
    public struct bm_HS2
    {
        public const int BarcodeLength = 22;

        public byte IssuerID;
        public int CompanyID;
        public byte CashDeskID;
        public int TicketID;
        public byte ProductCategory;
        public byte PersonCategory;
        public byte ValidityType;
        public byte ValidityTypeNumber;

        public byte[] ToBytes()
        {
            if (CompanyID < 0 || CompanyID > 0xFFFF) throw new OverflowException("CompanyID does not fit in 2 bytes");
            if (TicketID < 0 || TicketID > 0xFFFFFF) throw new OverflowException("TicketID does not fit in 3 bytes");
            return new byte[] { IssuerID, (byte)(CompanyID >> 8), (byte)CompanyID, CashDeskID,
                (byte)(TicketID >> 16), (byte)(TicketID >> 8), (byte)TicketID,
                ProductCategory, PersonCategory, ValidityType, ValidityTypeNumber };
        }

        public static bm_HS2 FromBytes(byte[] b)
        {
            if (b == null || b.Length != BarcodeLength / 2) throw new FormatException("HS2 data must be 11 bytes");
            return new bm_HS2
            {
                IssuerID = b[0], CompanyID = (b[1] << 8) | b[2], CashDeskID = b[3],
                TicketID = (b[4] << 16) | (b[5] << 8) | b[6],
                ProductCategory = b[7], PersonCategory = b[8], ValidityType = b[9], ValidityTypeNumber = b[10]
            };
        }

        public string ToBarcodeString()
        {
            return BitConverter.ToString(ToBytes()).Replace("-", "");
        }

        public static bm_HS2 FromBarcodeString(string barcode)
        {
            if (barcode == null || barcode.Length != BarcodeLength) throw new FormatException("HS2 barcode must be 22 characters");
            byte[] b = new byte[BarcodeLength / 2];
            for (int i = 0; i < b.Length; i++)
                b[i] = byte.Parse(barcode.Substring(i * 2, 2), NumberStyles.AllowHexSpecifier);
            return FromBytes(b);
        }
    }
}

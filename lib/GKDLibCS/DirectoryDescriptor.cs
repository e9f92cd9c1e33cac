namespace GKDLibCS
{
    /// <summary>
    /// Identifies a data carrier by its serial number.
    /// </summary>
    public class DirectoryDescriptor
    {
        public uint SerialNumber { get; }

        public DirectoryDescriptor(uint serialNumber)
        {
            SerialNumber = serialNumber;
        }

        /// <summary>
        /// Luhn check digit of the decimal serial number.
        /// </summary>
        public int LuhnNumber
        {
            get
            {
                string digits = SerialNumber.ToString();
                int sum = 0;
                for (int i = 0; i < digits.Length; i++)
                {
                    int d = digits[digits.Length - 1 - i] - '0';
                    if (i % 2 == 0)
                    {
                        d *= 2;
                        if (d > 9) d -= 9;
                    }
                    sum += d;
                }
                return (10 - sum % 10) % 10;
            }
        }

        public string ToStringWithLuhnNumber() => SerialNumber + "-" + LuhnNumber;
    }
}

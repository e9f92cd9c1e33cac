// Torvozo.Helpers: e-mail address checks.
using System.Text.RegularExpressions;

namespace Torvozo.Helpers
{
    public static class EMailHelper
    {
        private static readonly Regex _address = new Regex(@"^[^@\s]+@[^@\s]+\.[^@\s]+$");

        /// <summary>
        /// Null or empty text returns false before the pattern is tried.
        /// </summary>
        public static bool IsEmailAddress(string text)
        {
            return !string.IsNullOrEmpty(text) && _address.IsMatch(text);
        }
    }
}

// Stand-in of the CRM server (Torvozo.Services): an authenticated user and the rights it holds.
using System;
using System.Collections.Generic;

namespace Torvozo.Services
{
    public class LoginView
    {
        private readonly HashSet<string> _deniedRights;

        /// <param name="deniedRights">names of the functions that the user may not use, such as
        /// "Order.Create", "Order.Update", "Order.ModifyConformity"</param>
        public LoginView(string userName, IEnumerable<string> deniedRights)
        {
            UserName = userName;
            _deniedRights = new HashSet<string>(deniedRights ?? new string[0], StringComparer.OrdinalIgnoreCase);
        }

        public string UserName { get; private set; }

        /// <summary>True when the user may use the function.</summary>
        public bool HasRight(string function)
        {
            return !_deniedRights.Contains(function);
        }

        /// <summary>Answers a right check: refused with a message when the function is denied.</summary>
        public ValidationView CheckRight(string function)
        {
            return HasRight(function) ? new ValidationView(true) : new ValidationView(false, UserName + ": " + function + " is not allowed.");
        }
    }
}

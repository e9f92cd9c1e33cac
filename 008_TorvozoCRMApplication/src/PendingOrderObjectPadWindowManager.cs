/*
 * Sets up the order object pad window manager base for unconfirmed orders. The constructors pass
 * an order limitation selecting either all unconfirmed orders or those unconfirmed by a given
 * deadline. The manager reports one handled type, HelperClass's pending order type display. It
 * caches its accept button caption, looked up from localized text in domain 25.
 */
using System;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using Torvozo.CRMServices;
using Torvozo.Internationalization;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Handles AddEditPendingOrderObjectPadWindow and global reservations
    /// </summary>
    public class PendingOrderObjectPadWindowManager : OrderObjectPadWindowManager
    {
        /// <summary>
        /// Entry numbers for the localization lookup; only ProduceReservations (0) is used, for the
        /// accept button caption.
        /// </summary>
        private enum LocalizationEnum : int
        {
            ProduceReservations = 0,
        }

        private const int _cLocalizationDomain = 25;
        /// <summary>
        /// Resolves text by the localization file name, this class's domain and the enum's integer
        /// value; ProduceReservations gives entry 0 of domain 25.
        /// </summary>
        private static String FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName,
                                                             _cLocalizationDomain,
                                                             (int)localizationNumber);
        }

        public PendingOrderObjectPadWindowManager(LoginView login)
            : base(login, new OrderLimitationView(OrderLimitationEnum.Unconfirmed))
        {
        }

        /// <summary>
        /// The deadline travels inside the limitation view, next to UnconfirmedByDeadline.
        /// </summary>
        public PendingOrderObjectPadWindowManager(LoginView login, TimeSpan deadline)
            : base(login, new OrderLimitationView(OrderLimitationEnum.UnconfirmedByDeadline, deadline))
        {
        }

        private TorvoZo.Windows.Forms.TypeDisplay[] _handledTypes = null;
        /// <summary>
        /// Returns a list of types that are handled by this Object Pad window manager
        /// </summary>
        public override TorvoZo.Windows.Forms.TypeDisplay[] HandledTypes
        {
            get
            {
                // Built on first read and reused, so every caller gets the same one-element array
                // instance.
                if (_handledTypes == null)
                {
                    _handledTypes = new TorvoZo.Windows.Forms.TypeDisplay[] { HelperClass.PendingOrderTypeDisplay, };
                }
                return _handledTypes;
            }
        }

        private bool _isMyTypeDisplayInitNeeded = true;
        private TorvoZo.Windows.Forms.TypeDisplay _myTypeDisplay;
        /// <summary>
        /// Returns the type that this Object Pad window manager handles if it only handles one type or BaseTypeDisplay if it manages many types.
        /// </summary>
        public override TorvoZo.Windows.Forms.TypeDisplay MyTypeDisplay
        {
            get
            {
                if (_isMyTypeDisplayInitNeeded)
                {
                    _myTypeDisplay = HelperClass.PendingOrderTypeDisplay;
                }
                return _myTypeDisplay;
            }
        }

        private String _acceptButtonText = null;
        public override String AcceptButtonText
        {
            get
            {
                // The text is cached after the first lookup. If the lookup returns null, it runs
                // again on the next read.
                if (_acceptButtonText == null)
                {
                    _acceptButtonText = FindMessage(LocalizationEnum.ProduceReservations);
                }
                return _acceptButtonText;
            }
        }
    }
}

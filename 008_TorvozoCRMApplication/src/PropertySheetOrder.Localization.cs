/*
 * Adds two private numbered enums to the partial PropertySheetOrder class. One lists text entries
 * for the sheet's sections, fields, statuses, delivery modes and button tooltips. The other lists
 * keys for operation images.
 */
using System.Windows.Forms;

using TorvoZo.Windows.Forms;

using Torvozo.PresentationLayer;
using Torvozo.Services;
using Torvozo.Internationalization;
using Torvozo.CRMServices;
using TorvoZo.Resources.CashDeskServices;
using Torvozo.Application;

namespace Torvozo.CRMApplication
{
    internal partial class PropertySheetOrder : PropertySheetControl
    {
        /// <summary>
        /// Each member has an explicit integer value, so reordering or inserting members does not
        /// shift existing numbers. No member uses 28, so the values are not contiguous.
        /// </summary>
        private enum LocalizationEnum : int
        {
            Features = 0,
            Operations = 1,
            Identification = 2,
            OrderStatus = 3,
            OrderDelivery = 4,
            B2CCustomer = 5,
            B2BCustomer = 6,
            Voucher = 7,
            OrderId = 8,
            ExternalRef = 9,
            OrderSource = 10,
            OrderDate = 11,
            RegistrationDate = 12,
            Status = 13,
            Comment = 14,
            ReasonRejection = 15,
            IssuingDate = 16,
            DeliveryDate = 17,
            DeliveryDateUnknown = 18,
            Location = 19,
            Contact = 20,
            HomeAddress = 21,
            ZipCode = 22,
            Town = 23,
            Country = 24,
            ButtonEditOperationsToolTipText = 25,
            ButtonEditB2CCustomerToolTipText = 26,
            ButtonSetConformityToolTipText = 27,
            AmountTaxFree = 29,
            TaxAmount = 30,
            AmountWithTax = 31,
            /// <summary>
            /// The status texts (32 to 34) and delivery mode texts (37 to 39) are separate entries
            /// from the Status (13) and DeliveryMode (36) labels.
            /// </summary>
            StatusPending = 32,
            StatusClosed = 33,
            StatusArchived = 34,
            ConformityStatus = 35,
            DeliveryMode = 36,
            DeliveryModeHome = 37,
            DeliveryModeUndefined = 38,
            DeliveryModePickup = 39,
            ConformityGlossaryDefinition = 40,
            /// <summary>
            /// These three tooltips (41 to 43) sit apart from the general conformity tooltip at 27.
            /// </summary>
            ButtonSetConformityCheckedToolTipText = 41,
            ButtonSetConformityUnCheckedToolTipText = 42,
            ButtonSetConformityBlockedToolTipText = 43,
            ExpiryDate = 44,
        }


        /// <summary>
        /// These keys run from 0 to 8 with no gaps, one per kind of operation image.
        /// </summary>
        private enum OperationImageKeyEnum : int
        {
            Order = 0,
            Blank = 1,
            MainProduct = 2,
            Produced = 3,
            Package = 4,
            Merchandise = 5,
            TicketProduct = 6,
            Ticket = 7,
            Removed = 8,
        }
    }
}

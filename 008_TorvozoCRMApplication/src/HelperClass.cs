using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using Torvozo.CRMServices;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Class containing utility methods
    /// </summary>
    internal static class HelperClass
    {
        #region Internationalization
        /// <summary>
        /// Enumeration describing the localization constants
        /// </summary>
        private enum LocalizationEnum
        {
            /// <summary>
            /// Numbers are the text keys inside localization domain 4 and are looked up directly,
            /// so changing or reusing one makes it show a different text.
            /// </summary>
            B2CCustomerSingularText = 10,
            B2CCustomerPluralText = 11,
            B2CCustomerGlossaryDefinition = 12,
            FamilySingularText = 20,
            FamilyPluralText = 21,
            FamilyGlossaryDefinition = 22,
            OrderPadSingularText = 30,
            OrderPadPluralText = 31,
            OrderPadGlossaryDefinition = 32,
            OrderSingularText = 40,
            OrderPluralText = 41,
            OrderGlossaryDefinition = 42,
            QuoteSingularText = 43,
            QuotePluralText = 44,
            QuoteGlossaryDefinition = 45,
            PendingOrderSingularText = 50,
            PendingOrderPluralText = 51,
            PendingOrderGlossaryDefinition = 52,
            ProducedOrderSingularText = 60,
            ProducedOrderPluralText = 61,
            ProducedOrderGlossaryDefinition = 62,
            OrderPaymentSingularText = 70,
            OrderPaymentPluralText = 71,
            OrderPaymentGlossaryDefinition = 72,
            ConformityStatusChecked = 80,
            ConformityStatusInvalid = 81,
            ConformityStatusUndefined = 82,
            B2CCustomerGroupSingularText = 90,
            B2CCustomerGroupPluralText = 91,
            B2CCustomerGroupGlossaryDefinition = 92,
            B2BCustomerSingularText = 100,
            B2BCustomerPluralText = 101,
            B2BCustomerGlossaryDefinition = 102,
            B2CCustomerSimpleSingularText = 110,
            B2CCustomerSimplePluralText = 111,
            B2CCustomerSimpleGlossaryDefinition = 112,
        }

        /// <summary>
        /// Domain that every FindMessage call in this class reads from; each of the three classes
        /// here uses its own domain number.
        /// </summary>
        private const int _cLocalizationDomain = 4;

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            // The enum value is cast to int and used as the text key within this class's domain.
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }
        #endregion

        #region Enumerations
        /// <summary>
        /// Returns the display name for a conformity status; a status with no case of its own gets
        /// the text for key -1.
        /// </summary>
        internal static string GetOrderConformityStatusName(OrderConformityStatusEnum conformityStatus)
        {
            switch (conformityStatus)
            {
                case OrderConformityStatusEnum.Checked:
                    return FindMessage(LocalizationEnum.ConformityStatusChecked);
                case OrderConformityStatusEnum.Invalid:
                    return FindMessage(LocalizationEnum.ConformityStatusInvalid);
                case OrderConformityStatusEnum.Undefined:
                    return FindMessage(LocalizationEnum.ConformityStatusUndefined);
                default:
                    // Incomplete and any other status without its own case fall through here and
                    // look up key -1 in the same domain.
                    return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, -1);
            }
        }
        #endregion

        #region Icons
        /// <summary>
        /// Static fields are initialized in textual order, so these icons and bitmaps must stay
        /// declared above the TypeDisplay and SecondaryWindowManager fields that read them; moved
        /// below, those fields would receive null.
        /// </summary>
        private static System.Drawing.Icon _iconB2BCustomer = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.B2BCustomer");
        private static System.Drawing.Image _imgB2BCustomer32 = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.B2BCustomer", 32, 32);
        private static System.Drawing.Icon _iconB2CCustomer = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.B2CCustomer");
        private static System.Drawing.Image _imgB2CCustomer32 = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.B2CCustomer", 32, 32);
        private static System.Drawing.Icon _iconFamily = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Family");
        private static System.Drawing.Image _imgFamily32 = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Family", 32, 32);
        private static System.Drawing.Icon _iconOrder = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Order");
        private static System.Drawing.Image _imgOrder32 = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Order", 32, 32);
        /// <summary>
        /// Pending orders reuse the plain order resource, so they show the same icon as orders.
        /// </summary>
        private static System.Drawing.Icon _iconPendingOrder = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Order");
        private static System.Drawing.Image _imgPendingOrder32 = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Order", 32, 32); 
        /// <summary>
        /// Produced orders take their image from the cash-desk resource accessor rather than the
        /// general one.
        /// </summary>
        private static System.Drawing.Icon _iconProducedOrder = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Objects.Order-Ticket");
        private static System.Drawing.Image _imgProducedOrder32 = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Objects.Order-Ticket", 32, 32);
        #endregion

        #region Windows
        /// <summary>
        /// The singular text is passed for both text arguments, so the window shows the singular
        /// name in both places.
        /// </summary>
        internal static SecondaryWindowManager B2CCustomerSecondaryWindowManager = new TorvoZo.Windows.Forms.SecondaryWindowManager(_iconB2CCustomer, FindMessage(LocalizationEnum.B2CCustomerSingularText), FindMessage(LocalizationEnum.B2CCustomerSingularText), _imgB2CCustomer32, FindMessage(LocalizationEnum.B2CCustomerGlossaryDefinition));
        #endregion

        #region Display-only Type
        /// <summary>
        /// Type-related data structure for B2C customers identified by means of their contact data
        /// </summary>
        internal static TypeDisplay B2CCustomerPadTypeDisplay = new TypeDisplay(typeof(B2CCustomerObjectPadWindowManager), FindMessage(LocalizationEnum.B2CCustomerSingularText), FindMessage(LocalizationEnum.B2CCustomerPluralText), _iconB2CCustomer, _imgB2CCustomer32, FindMessage(LocalizationEnum.B2CCustomerGlossaryDefinition));
        /// <summary>
        /// Same icon and image as the pad display above, but keyed to the B2CCustomer type and
        /// using the "simple" texts 110 to 112.
        /// </summary>
        internal static TypeDisplay B2CCustomerSimpleTypeDisplay = new TypeDisplay(typeof(B2CCustomer), FindMessage(LocalizationEnum.B2CCustomerSimpleSingularText), FindMessage(LocalizationEnum.B2CCustomerSimplePluralText), _iconB2CCustomer, _imgB2CCustomer32, FindMessage(LocalizationEnum.B2CCustomerSimpleGlossaryDefinition));

        /// <summary>
        /// Type-related data structure for B2C customer groups
        /// </summary>
        internal static TypeDisplay B2CCustomerGroupTypeDisplay = new TypeDisplay(typeof(B2CCustomerGroup), FindMessage(LocalizationEnum.B2CCustomerGroupSingularText), FindMessage(LocalizationEnum.B2CCustomerGroupPluralText), _iconFamily, _imgFamily32, FindMessage(LocalizationEnum.B2CCustomerGroupGlossaryDefinition));

        /// <summary>
        /// Type-related data structure for B2B customers
        /// </summary>
        internal static TypeDisplay B2BCustomerTypeDisplay = new TypeDisplay(typeof(B2BCustomer), FindMessage(LocalizationEnum.B2BCustomerSingularText), FindMessage(LocalizationEnum.B2BCustomerPluralText), _iconB2BCustomer, _imgB2BCustomer32, FindMessage(LocalizationEnum.B2BCustomerGlossaryDefinition));

        /// <summary>
        /// Type-related data structure for families
        /// </summary>
        internal static TypeDisplay FamilyTypeDisplay = new TypeDisplay(typeof(Family), FindMessage(LocalizationEnum.FamilySingularText), FindMessage(LocalizationEnum.FamilyPluralText), _iconFamily, _imgFamily32, FindMessage(LocalizationEnum.FamilyGlossaryDefinition));
        /// <summary>
        /// Families reuse the family icon and image that the B2C customer group display also uses.
        /// </summary>
        internal static SecondaryWindowManager FamilySecondaryWindowManager = new TorvoZo.Windows.Forms.SecondaryWindowManager(_iconFamily, FindMessage(LocalizationEnum.FamilySingularText), FindMessage(LocalizationEnum.FamilySingularText), _imgFamily32, FindMessage(LocalizationEnum.FamilyGlossaryDefinition));

        /// <summary>
        /// Type-related data structure for all orders
        /// </summary>
        internal static TypeDisplay OrderPadTypeDisplayForAllOrders = new TypeDisplay(typeof(OrderObjectPadWindowManager), FindMessage(LocalizationEnum.OrderPadSingularText), FindMessage(LocalizationEnum.OrderPadPluralText), _iconOrder, _imgOrder32, FindMessage(LocalizationEnum.OrderPadGlossaryDefinition));

        /// <summary>
        /// Type-related data structure for orders
        /// </summary>
        internal static TypeDisplay OrderTypeDisplay = new TypeDisplay(typeof(Order), FindMessage(LocalizationEnum.OrderSingularText), FindMessage(LocalizationEnum.OrderPluralText), _iconOrder, _imgOrder32, FindMessage(LocalizationEnum.OrderGlossaryDefinition));
        /// <summary>
        /// Order, order payment and quote displays all share the order icon and image.
        /// </summary>
        internal static SecondaryWindowManager OrderSecondaryWindowManager = new TorvoZo.Windows.Forms.SecondaryWindowManager(_iconOrder, FindMessage(LocalizationEnum.OrderSingularText), FindMessage(LocalizationEnum.OrderSingularText), _imgOrder32, FindMessage(LocalizationEnum.OrderGlossaryDefinition));

        /// <summary>
        /// Pending and produced order displays are keyed to the same Order type as OrderTypeDisplay
        /// and differ only in texts and images, so anything that looks up a display by type cannot
        /// tell the three apart.
        /// </summary>
        internal static TypeDisplay PendingOrderTypeDisplay = new TypeDisplay(typeof(Order), FindMessage(LocalizationEnum.PendingOrderSingularText), FindMessage(LocalizationEnum.PendingOrderPluralText), _iconPendingOrder, _imgPendingOrder32, FindMessage(LocalizationEnum.PendingOrderGlossaryDefinition));
        internal static SecondaryWindowManager PendingOrderSecondaryWindowManager = new TorvoZo.Windows.Forms.SecondaryWindowManager(_iconPendingOrder, FindMessage(LocalizationEnum.PendingOrderSingularText), FindMessage(LocalizationEnum.PendingOrderSingularText), _imgPendingOrder32, FindMessage(LocalizationEnum.PendingOrderGlossaryDefinition));

        internal static TypeDisplay ProducedOrderTypeDisplay = new TypeDisplay(typeof(Order), FindMessage(LocalizationEnum.ProducedOrderSingularText), FindMessage(LocalizationEnum.ProducedOrderPluralText), _iconProducedOrder, _imgProducedOrder32, FindMessage(LocalizationEnum.ProducedOrderGlossaryDefinition));
        internal static SecondaryWindowManager ProducedOrderSecondaryWindowManager = new TorvoZo.Windows.Forms.SecondaryWindowManager(_iconProducedOrder, FindMessage(LocalizationEnum.ProducedOrderSingularText), FindMessage(LocalizationEnum.ProducedOrderSingularText), _imgProducedOrder32, FindMessage(LocalizationEnum.ProducedOrderGlossaryDefinition));

        /// <summary>
        /// Type-related data structure for order payments
        /// </summary>
        internal static TypeDisplay OrderPaymentTypeDisplay = new TypeDisplay(typeof(OrderPayment), FindMessage(LocalizationEnum.OrderPaymentSingularText), FindMessage(LocalizationEnum.OrderPaymentPluralText), _iconOrder, _imgOrder32, FindMessage(LocalizationEnum.OrderPaymentGlossaryDefinition));

        /// <summary>
        /// Type-related data structure for quotes
        /// </summary>
        internal static TypeDisplay QuoteTypeDisplay = new TypeDisplay(typeof(Quote), FindMessage(LocalizationEnum.QuoteSingularText), FindMessage(LocalizationEnum.QuotePluralText), _iconOrder, _imgOrder32, FindMessage(LocalizationEnum.OrderGlossaryDefinition));
        /// <summary>
        /// The quote display above takes its glossary text from the order entry (42), not from
        /// QuoteGlossaryDefinition (45).
        /// </summary>
        internal static SecondaryWindowManager OrderPaymentSecondaryWindowManager = new TorvoZo.Windows.Forms.SecondaryWindowManager(_iconOrder, FindMessage(LocalizationEnum.OrderPaymentSingularText), FindMessage(LocalizationEnum.OrderPaymentSingularText), _imgOrder32, FindMessage(LocalizationEnum.OrderPaymentGlossaryDefinition));
        #endregion

        #region Objects
        /// <summary>
        /// Creates the correct instance of the ObjectPad WindowManager class for the given ObjectPad attribute
        /// </summary>
        /// <param name="login">Authenticated user for whom the instance shall be created</param>
        /// <param name="objectPadAttribute">ObjectPad attribute for which the instance shall be created</param>
        /// <returns>ObjectPad WindowManager instance corresponding to the given ObjectPad attribute</returns>
        internal static ObjectPadWindowManager CreateObjectPadWindowManagerFromAttribute(LoginView login, ObjectPadAttributeTypeView objectPadAttribute)
        {
            // A null attribute, or a pad type with no case below, yields null, so callers must
            // handle a missing window manager.
            if (objectPadAttribute != null)
            {
                switch (objectPadAttribute.ObjectPadType)
                {
                    case ObjectPadAttributeTypeEnum.B2CCustomer:
                        return new B2CCustomerObjectPadWindowManager(login, false);

                    case ObjectPadAttributeTypeEnum.Family:
                        // The family pad is created with a null second argument, while the B2C
                        // customer pad gets false.
                        return new B2CParentsObjectPadWindowManager(login, null);
                }
            }
            return null;
        }

        /// <summary>
        /// Creates the correct instance of the PropertySheet class for the given B2C customer
        /// </summary>
        /// <param name="windowManagerOwner">Window Manager owner for the instance to be created</param>
        /// <param name="login">Authenticated user for whom the instance to be created</param>
        /// <param name="b2cCustomerShortView">B2C customer for which the instance shall be created</param>
        /// <param name="forceReadOnly">Is the window supposed to be read-only anyway?</param>
        /// <returns>B2C customer PropertySheet instance corresponding to the given B2C customer</returns>
        /// <param name="allowNavigation">Navigation button is enabled?</param>
        /// <param name="calledByCashDesk">True if called by the Cashdesk applicaiton We need this flag to show the End of Stay button with all parents selected</param>
        /// <returns>PropertySheetB2CCustomer user interface object</returns>
        internal static PropertySheetB2CCustomer CreatePropertySheetB2CCustomer(IWindowManager windowManagerOwner, LoginView login, Torvozo.Services.ShortView b2cCustomerShortView, bool forceReadOnly, bool allowNavigation, bool calledByCashDesk)
        {
            bool isReadOnly;

            // Returns null when no customer view is given; the property sheet is only built for an
            // existing customer.
            if (b2cCustomerShortView != null)
            {
                isReadOnly = forceReadOnly;

                if (!isReadOnly)
                {
                    // The update right is asked for only when read-only is not already forced,
                    // which avoids a service call.
                    ValidationView validationView = B2CCustomerServiceManager.MyInstance.GetObjectRight(login, b2cCustomerShortView, ObjectFunctionEnum.Update);

                    // A null validation leaves the sheet editable; only an explicit false answer
                    // makes it read-only.
                    isReadOnly = ((validationView != null) && (!validationView.Value));
                }
                return new PropertySheetB2CCustomer(windowManagerOwner, login, isReadOnly, allowNavigation, calledByCashDesk);
            }
            return null;
        }

        /// <summary>
        /// Creates the correct instance of the PropertySheet class for the given B2C customer group
        /// </summary>
        /// <param name="login">Authenticated user for whom the instance to be created</param>
        /// <param name="familyShortView">B2C customer group for which the instance shall be created</param>
        /// <param name="forceReadOnly">Is the window supposed to be read-only anyway?</param>
        /// <returns>B2C customer group PropertySheet instance corresponding to the given B2C customer</returns>
        /// <param name="allowNavigation">Navigation buttons enabled?</param>
        /// <param name="defaultFamilyName">Default family name to be applied if current family name is empty</param>
        /// <returns>PropertySheetFamily user interface object</returns>
        internal static PropertySheetFamily CreatePropertySheetFamily(IWindowManager windowManagerOwner, LoginView login, ShortView familyShortView, bool forceReadOnly, bool allowNavigation, string defaultFamilyName)
        {
            bool isReadOnly;

            // Same rules as the customer sheet: null input gives null, and only an explicit
            // refused update right makes it read-only.
            if (familyShortView != null)
            {
                isReadOnly = forceReadOnly;
                if (!isReadOnly)
                {
                    ValidationView validationView = FamilyServiceManager.MyInstance.GetObjectRight(login, familyShortView, ObjectFunctionEnum.Update);

                    isReadOnly = ((validationView != null) && (!validationView.Value));
                }
                return new PropertySheetFamily(windowManagerOwner, login, isReadOnly, allowNavigation, defaultFamilyName);
            }
            return null;
        }

        /// <summary>
        /// Creates the correct instance of the PropertySheet class for the given order
        /// </summary>
        /// <param name="login">Authenticated user for whom the instance to be created</param>
        /// <param name="orderShortView">Order for which the instance shall be created</param>
        /// <param name="forceReadOnly">Is the window supposed to be read-only anyway?</param>
        /// <param name="allowNavigation">Navigation enabled?</param>
        /// <returns>Order PropertySheet instance corresponding to the given order</returns>
        internal static PropertySheetOrder CreatePropertySheetOrder(IWindowManager windowManagerOwner, LoginView login, Torvozo.Services.ShortView orderShortView, bool forceReadOnly, bool allowNavigation)
        {
            bool isReadOnly;

            // Same rules: null input gives null, and only an explicit refused update right makes
            // it read-only.
            if (orderShortView != null)
            {
                isReadOnly = forceReadOnly;
                if (!isReadOnly)
                {
                    ValidationView validationView = OrderServiceManager.MyInstance.GetObjectRight(login, orderShortView, ObjectFunctionEnum.Update);

                    isReadOnly = ((validationView != null) && (!validationView.Value));
                }
                return new PropertySheetOrder(windowManagerOwner, login, isReadOnly, allowNavigation);
            }
            return null;
        }

        /// <summary>
        /// Creates the correct instance of the PropertySheet class for the given order payment
        /// </summary>
        /// <param name="login">Authenticated user for whom the instance to be created</param>
        /// <param name="orderPaymentShortView">Order for which the instance shall be created</param>
        /// <param name="forceReadOnly">Is the window supposed to be read-only anyway?</param>
        /// <param name="allowNavigation">Navigation enabled?</param>
        /// <returns>Order PropertySheet instance corresponding to the given order</returns>
        internal static PropertySheetOrderPayment CreatePropertySheetOrderPayment(IWindowManager windowManagerOwner, LoginView login, Torvozo.Services.ShortView orderPaymentShortView, bool forceReadOnly, bool allowNavigation)
        {
            bool isReadOnly;

            if (orderPaymentShortView != null)
            {
                isReadOnly = forceReadOnly;
                if (!isReadOnly)
                {
                    // The update right for a payment is asked of the order service, with the
                    // payment view passed in.
                    ValidationView validationView = OrderServiceManager.MyInstance.GetObjectRight(login, orderPaymentShortView, ObjectFunctionEnum.Update);

                    isReadOnly = ((validationView != null) && (!validationView.Value));
                }
                return new PropertySheetOrderPayment(windowManagerOwner, login, isReadOnly, allowNavigation);
            }
            return null;
        }
        #endregion

        #region Direct letter/label production
        internal static ValidationView ProduceDeliveryLetter(LoginView login, string[] orderIds)
        {
            // These wrappers all pass false as the last argument, while the order pad passes true
            // for the same service call.
            return OrderServiceManager.MyInstance.ProduceLettersAndLabels(login, OrderLetterAndLabelEnum.DeliveryLetter, orderIds, false);
        }

        internal static ValidationView ProduceNonConformityLetter(LoginView login, string[] orderIds)
        {
            return OrderServiceManager.MyInstance.ProduceLettersAndLabels(login, OrderLetterAndLabelEnum.NoConformityLetter, orderIds, false);
        }

        internal static ValidationView ProduceReservationLabel(LoginView login, string[] orderIds)
        {
            return OrderServiceManager.MyInstance.ProduceLettersAndLabels(login, OrderLetterAndLabelEnum.ReservationLabel, orderIds, false);
        }

        internal static ValidationView ProduceDeliveryMail(LoginView login, string[] orderIds)
        {
            return OrderServiceManager.MyInstance.ProduceLettersAndLabels(login, OrderLetterAndLabelEnum.EMailDelivery, orderIds, false);
        }

        internal static ValidationView ProduceNonConformityMail(LoginView login, string[] orderIds)
        {
            return OrderServiceManager.MyInstance.ProduceLettersAndLabels(login, OrderLetterAndLabelEnum.EMailNoConformity, orderIds, false);
        }

        internal static ValidationView ProduceDataExport(LoginView login, string[] orderIds)
        {
            // Data export and issuing report go through the same letter-and-label service with
            // their own production kinds.
            return OrderServiceManager.MyInstance.ProduceLettersAndLabels(login, OrderLetterAndLabelEnum.CreateData, orderIds, false);
        }

        internal static ValidationView ProduceIssuingReport(LoginView login, string[] orderIds)
        {
            return OrderServiceManager.MyInstance.ProduceLettersAndLabels(login, OrderLetterAndLabelEnum.PrintList, orderIds, false);
        }
        #endregion

        #region Message boxes
        // The part's classes call these through this class; they are the framework's.
        internal static void ShowValidationViewMessage(IWindowManager owner, ValidationView validation)
        {
            Torvozo.Application.HelperClass.ShowValidationViewMessage(owner, validation);
        }

        internal static StandardMessageBoxButtons ShowQuestionMessageBox(IWindowManager owner, string text, string caption)
        {
            return Torvozo.Application.HelperClass.ShowQuestionMessageBox(owner, text, caption);
        }

        internal static StandardMessageBoxEventArgs GetStandardMessageBoxEventArgs(string text, string caption)
        {
            return Torvozo.Application.HelperClass.GetStandardMessageBoxEventArgs(text, caption);
        }
        #endregion
    }
}
/*
 * Object pad manager for orders, quotes and order payments, backed by OrderServiceManager: it
 * loads or creates objects of these kinds, builds their property sheets and opens further pads
 * from attributes. GetObject and AddNewObject remember the short view and type of the object they
 * produce. GetPropertySheetControl reuses that pair when asked for the same id and otherwise
 * queries the service again. Property sheets and child pads created here are collected in lists
 * and disposed together with this manager.
 */
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using System;
using System.Collections.Generic;
using System.Drawing;
using ObjectPadWindowManager = Torvozo.Application.ObjectPadWindowManager;

namespace Torvozo.CRMApplication
{
    public abstract class BasicOrderObjectPadWindowManager : ObjectPadWindowManager
    {
        #region Private Members

        private const int _cLocalizationDomain = 17;
        /// <summary>
        /// Each member's ordinal is the text number looked up within domain 17, so reordering
        /// members changes the text returned.
        /// </summary>
        private enum LocalizationEnum
        {
            WaitingMessage
        }

        private readonly LoginView _login;
        /// <summary>
        /// Child pads created by GetObjectPadWindowManagerFromAttribute; this manager disposes them
        /// in Dispose.
        /// </summary>
        private List<ObjectPadWindowManager> _createdObjectPadWM;
        /// <summary>
        /// Property sheets handed out by GetPropertySheetControl, disposed together with this
        /// manager.
        /// </summary>
        private List<PropertySheetControl> _createdPropertySheets;
        /// <summary>
        /// Short view and its type from the last GetObject or AddNewObject call; both are reset at
        /// the start of each such call and reused by GetPropertySheetControl when the ids match.
        /// </summary>
        private ShortView _lastLoadedShortView;
        private Type _lastLoadedShortViewType;
        #endregion

        #region Protected Internal Methods

        /// <summary>
        /// Passes OrderServiceManager as the pad's service, with the limitation forwarded to the
        /// base.
        /// </summary>
        protected internal BasicOrderObjectPadWindowManager(LoginView login, OrderLimitationView limitation)
            : base(login, OrderServiceManager.MyInstance, limitation)
        {
            _login = login;
            WaitingMessage = FindMessage(LocalizationEnum.WaitingMessage);
        }

        #endregion
        #region Methods

        private static String FindMessage(LocalizationEnum localizationNumber)
        {
            return Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        #endregion

        #region ObjectPadWindowManager


        public override string LastUpdatedObjectId
        {
            get
            {
                // The Order value takes priority, and the OrderPayment value is used only when
                // Order's is null or empty.
                if (!string.IsNullOrEmpty(Order.LastSavedObjectIdToSelect))
                {
                    return Order.LastSavedObjectIdToSelect;
                }
                else if (!string.IsNullOrEmpty(OrderPayment.LastSavedObjectIdToSelect))
                {
                    return OrderPayment.LastSavedObjectIdToSelect;
                }
                return null;
            }
            set
            {
                // The same value is written to both, so setting null clears both sources.
                Order.LastSavedObjectIdToSelect = value;
                OrderPayment.LastSavedObjectIdToSelect = value;
            }
        }

        public override IStorableObject GetObject(object id)
        {
            // The cache is cleared before the early return, so a failed load never leaves the
            // previous object's short view behind.
            _lastLoadedShortView = null;
            _lastLoadedShortViewType = null;
            if (id == null || string.IsNullOrEmpty(id.ToString()))
            {
                return null;
            }
                // The full view decides the wrapper: an OrderView with IsQuote false gives an
                // Order, one with IsQuote true gives a Quote, and an OrderPaymentView gives an
                // OrderPayment. Any other result, including null, gives null with the cache left
                // empty.
                var fullView = OrderServiceManager.MyInstance.GetFullView(_login, id.ToString());
                if (fullView != null && fullView is OrderView && !((OrderView)fullView).IsQuote)
                {
                    var order = new Order(this, _login, (OrderView)fullView);
                    _lastLoadedShortView = Order.OrderToShortView(order);
                    _lastLoadedShortViewType = typeof(Order);
                    return order;
                }
                else if (fullView != null && fullView is OrderView && ((OrderView)fullView).IsQuote)
                {
                    var quote = new Quote(this, _login, (OrderView)fullView);
                    // The quote is converted with Order.OrderToShortView but cached with type
                    // Quote.
                    _lastLoadedShortView = Order.OrderToShortView(quote);
                    _lastLoadedShortViewType = typeof(Quote);
                    return quote;
                }
                else if (fullView != null && fullView is OrderPaymentView)
                {
                    var orderPayment = new OrderPayment(this, _login, (OrderPaymentView)fullView);
                    _lastLoadedShortView = OrderPayment.OrderPaymentToShortView(orderPayment);
                    _lastLoadedShortViewType = typeof(OrderPayment);
                    return orderPayment;
                }
                else
                {
                    return null;
                }
        }
        /// <summary>
        /// Each supported type first checks the Create right, and a null validation counts as
        /// allowed. When the right is denied, the validation message is shown and control falls
        /// through to return null, as it does for any unsupported type.
        /// </summary>
        public override IStorableObject AddNewObject(Type objectType)
        {
            _lastLoadedShortView = null;
            _lastLoadedShortViewType = null;
            if (objectType == typeof(Quote))
            {
                var validation = OrderServiceManager.MyInstance.GetObjectPadRight(_login, ObjectPadFunctionEnum.Create);
                if (validation != null && !validation.Value)
                {
                    Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validation);
                }
                else
                {
                    var quoteView = OrderServiceManager.MyInstance.CreateNewQuote(_login);
                    var quote = new Quote(this, _login, quoteView);
                    _lastLoadedShortView = Quote.QuoteToShortView(quote);
                    _lastLoadedShortViewType = typeof(Quote);
                    return quote;
                }
            }
            else if (objectType == typeof(Order))
            {
                var validation = OrderServiceManager.MyInstance.GetObjectPadRight(_login, ObjectPadFunctionEnum.Create);
                if (validation != null && !validation.Value)
                {
                    Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validation);
                }
                else
                {
                    var orderView = OrderServiceManager.MyInstance.CreateNewOrder(_login);
                    var order = new Order(this, _login, orderView);
                    _lastLoadedShortView = Order.OrderToShortView(order);
                    _lastLoadedShortViewType = typeof(Order);
                    return order;
                }
            }
            else if (objectType == typeof(OrderPayment))
            {
                var validation = OrderServiceManager.MyInstance.GetObjectPadRight(_login, ObjectPadFunctionEnum.Create);
                if (validation != null && !validation.Value)
                {
                    Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validation);
                }
                else
                {
                    var orderPaymentView = OrderServiceManager.MyInstance.CreateNewOrderPayment(_login);
                    var orderPayment = new OrderPayment(this, _login, orderPaymentView);
                    _lastLoadedShortView = OrderPayment.OrderPaymentToShortView(orderPayment);
                    _lastLoadedShortViewType = typeof(OrderPayment);
                    return orderPayment;
                }
            }
            return null;
        }
        public override PropertySheetControl GetPropertySheetControl(object id, out Size propertySheetSize)
        {
            // The out size is assigned first because every return path, including the early null
            // return, must set it.
            propertySheetSize = PresentationLayerHelper.cStandardWindowSize;
            if (id == null || string.IsNullOrEmpty(id.ToString()))
            {
                return null;
            }

            ShortView shortView = null;
            Type shortViewType = null;
            // On a cache hit, the manager reuses what GetObject or AddNewObject just produced and
            // skips two service calls; the cache is not cleared here, so later calls for the same
            // id hit it again.
            if (_lastLoadedShortView != null && _lastLoadedShortView.Id == id.ToString())
            {
                shortView = _lastLoadedShortView;
                shortViewType = _lastLoadedShortViewType;
            }
            else
            {
                // On a cache miss, both views are fetched; the full view only classifies the id,
                // and any OrderView, quote or not, maps to Order here.
                shortView = OrderServiceManager.MyInstance.GetShortView(_login, id.ToString());
                var fullView = OrderServiceManager.MyInstance.GetFullView(_login, id.ToString());
                if (fullView != null)
                {
                    if (fullView is OrderView)
                    {
                        shortViewType = typeof(Order);
                    }
                    else if (fullView is OrderPaymentView)
                    {
                        shortViewType = typeof(OrderPayment);
                    }
                }
            }
         
            //It seems that all is ok for this id, well create the propertySheet
            if (shortView != null && shortViewType != null)
            {

                // More than one filtered object puts the sheet into multiple-selection mode.
                var isMultipleSelection = FilteredObjectsNumber > 1;
                PropertySheetControl propertySheet = null;
                // Orders and quotes share the order sheet; a type matching neither case leaves the
                // sheet null, and null is returned.
                if (shortViewType == typeof(Order) || shortViewType == typeof(Quote))
                {
                    propertySheet = HelperClass.CreatePropertySheetOrder(this, _login, shortView, false, isMultipleSelection);
                }
                else if (shortViewType == typeof(OrderPayment))
                {
                    propertySheet = HelperClass.CreatePropertySheetOrderPayment(this, _login, shortView, false, isMultipleSelection);
                }
                if (propertySheet != null)
                {
                    // Sheets are tracked so that Dispose can release them; the list is created on
                    // first use.
                    if (_createdPropertySheets == null)
                    {
                        _createdPropertySheets = new List<PropertySheetControl>();
                    }
                    _createdPropertySheets.Add(propertySheet);
                }
                return propertySheet;
            }
            return null;
        }
        public override ObjectPadWindowManager GetObjectPadWindowManagerFromAttribute(ObjectPadAttributeTypeView objectPadAttribute)
        {
            // A null attribute returns null; a pad that was created is recorded so Dispose
            // releases it.
            if (objectPadAttribute != null)
            {
                var objectPad = HelperClass.CreateObjectPadWindowManagerFromAttribute(_login, objectPadAttribute);
                if (objectPad != null)
                {
                    if (_createdObjectPadWM == null)
                    {
                        _createdObjectPadWM = new List<ObjectPadWindowManager>();
                    }
                    _createdObjectPadWM.Add(objectPad);
                }
                return objectPad;
            }
            return null;
        }

        protected override void Dispose(bool disposing)
        {
            // Children are disposed only on explicit disposal and only while Disposed is still
            // false; the base dispose runs in every case.
            if (!Disposed && disposing)
            {
                if (_createdObjectPadWM != null && _createdObjectPadWM.Count > 0)
                {
                    foreach (var wm in _createdObjectPadWM)
                    {
                        wm.Dispose();
                    }
                }
                if (_createdPropertySheets != null && _createdPropertySheets.Count > 0)
                {
                    foreach (var propertySheet in _createdPropertySheets)
                    {
                        propertySheet.Dispose();
                    }
                }
            }
            base.Dispose(disposing);
        }

        public override bool FinishProcess()
        {
            // Adds nothing to the base behaviour.
            return base.FinishProcess();
        }
        #endregion
    }
}

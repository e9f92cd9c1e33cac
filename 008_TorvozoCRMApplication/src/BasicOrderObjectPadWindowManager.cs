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
        private enum LocalizationEnum
        {
            WaitingMessage
        }

        private readonly LoginView _login;
        private List<ObjectPadWindowManager> _createdObjectPadWM;
        private List<PropertySheetControl> _createdPropertySheets;
        private ShortView _lastLoadedShortView;
        private Type _lastLoadedShortViewType;
        #endregion

        #region Protected Internal Methods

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
                Order.LastSavedObjectIdToSelect = value;
                OrderPayment.LastSavedObjectIdToSelect = value;
            }
        }

        public override IStorableObject GetObject(object id)
        {
            _lastLoadedShortView = null;
            _lastLoadedShortViewType = null;
            if (id == null || string.IsNullOrEmpty(id.ToString()))
            {
                return null;
            }
                var fullView = ((ObjectPadServiceManager)OrderServiceManager.MyInstance).GetFullView(_login, id.ToString());
                if (fullView != null && fullView is OrderView && !((OrderView)fullView).IsQuote)
                {
                    var wo = new Order(this, _login, (OrderView)fullView);
                    _lastLoadedShortView = Order.OrderToShortView(wo);
                    _lastLoadedShortViewType = typeof(Order);
                    return wo;
                }
                else if (fullView != null && fullView is OrderView && ((OrderView)fullView).IsQuote)
                {
                    var wq = new Quote(this, _login, (OrderView)fullView);
                    _lastLoadedShortView = Order.OrderToShortView(wq);
                    _lastLoadedShortViewType = typeof(Quote);
                    return wq;
                }
                else if (fullView != null && fullView is OrderPaymentView)
                {
                    var wp = new OrderPayment(this, _login, (OrderPaymentView)fullView);
                    _lastLoadedShortView = OrderPayment.OrderPaymentToShortView(wp);
                    _lastLoadedShortViewType = typeof(OrderPayment);
                    return wp;
                }
                else
                {
                    return null;
                }
        }
        public override IStorableObject AddNewObject(Type objectType)
        {
            _lastLoadedShortView = null;
            _lastLoadedShortViewType = null;
            if (objectType == typeof(Quote))
            {
                var validation = ((ObjectPadServiceManager)OrderServiceManager.MyInstance).GetObjectPadRight(_login, ObjectPadFunctionEnum.Create);
                if (validation != null && !validation.Value)
                {
                    Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validation);
                }
                else
                {
                    var wq = OrderServiceManager.MyInstance.CreateNewQuote(_login);
                    var wo = new Quote(this, _login, wq);
                    _lastLoadedShortView = Quote.QuoteToShortView(wo);
                    _lastLoadedShortViewType = typeof(Quote);
                    return wo;
                }
            }
            else if (objectType == typeof(Order))
            {
                var validation = ((ObjectPadServiceManager)OrderServiceManager.MyInstance).GetObjectPadRight(_login, ObjectPadFunctionEnum.Create);
                if (validation != null && !validation.Value)
                {
                    Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validation);
                }
                else
                {
                    var wo = OrderServiceManager.MyInstance.CreateNewOrder(_login);
                    var wobo = new Order(this, _login, wo);
                    _lastLoadedShortView = Order.OrderToShortView(wobo);
                    _lastLoadedShortViewType = typeof(Order);
                    return wobo;
                }
            }
            else if (objectType == typeof(OrderPayment))
            {
                var validation = ((ObjectPadServiceManager)OrderServiceManager.MyInstance).GetObjectPadRight(_login, ObjectPadFunctionEnum.Create);
                if (validation != null && !validation.Value)
                {
                    Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validation);
                }
                else
                {
                    var wo = OrderServiceManager.MyInstance.CreateNewOrderPayment(_login);
                    var wpo = new OrderPayment(this, _login, wo);
                    _lastLoadedShortView = OrderPayment.OrderPaymentToShortView(wpo);
                    _lastLoadedShortViewType = typeof(OrderPayment);
                    return wpo;
                }
            }
            return null;
        }
        public override PropertySheetControl GetPropertySheetControl(object id, out Size propertySheetSize)
        {
            propertySheetSize = PresentationLayerHelper.cStandardWindowSize;
            if (id == null || string.IsNullOrEmpty(id.ToString()))
            {
                return null;
            }

            ShortView sv = null;
            Type svType = null;
            if (_lastLoadedShortView != null && _lastLoadedShortView.Id == id.ToString())
            {
                sv = _lastLoadedShortView;
                svType = _lastLoadedShortViewType;
            }
            else
            {
                sv = ((ObjectPadServiceManager)OrderServiceManager.MyInstance).GetShortView(_login, id.ToString());
                var fullView = ((ObjectPadServiceManager)OrderServiceManager.MyInstance).GetFullView(_login, id.ToString());
                if (fullView != null)
                {
                    if (fullView is OrderView)
                    {
                        svType = typeof(Order);
                    }
                    else if (fullView is OrderPaymentView)
                    {
                        svType = typeof(OrderPayment);
                    }
                }
            }
         
            //It seems that all is ok for this id, well create the propertySheet
            if (sv != null && svType != null)
            {

                var isMultipleSelection = FilteredObjectsNumber > 1;
                PropertySheetControl ps = null;
                if (svType == typeof(Order) || svType == typeof(Quote))
                {
                    ps = HelperClass.CreatePropertySheetOrder(this, _login, sv, false, isMultipleSelection);
                }
                else if (svType == typeof(OrderPayment))
                {
                    ps = HelperClass.CreatePropertySheetOrderPayment(this, _login, sv, false, isMultipleSelection);
                }
                if (ps != null)
                {
                    if (_createdPropertySheets == null)
                    {
                        _createdPropertySheets = new List<PropertySheetControl>();
                    }
                    _createdPropertySheets.Add(ps);
                }
                return ps;
            }
            return null;
        }
        public override ObjectPadWindowManager GetObjectPadWindowManagerFromAttribute(ObjectPadAttributeTypeView objectPadAttribute)
        {
            if (objectPadAttribute != null)
            {
                var res = HelperClass.CreateObjectPadWindowManagerFromAttribute(_login, objectPadAttribute);
                if (res != null)
                {
                    if (_createdObjectPadWM == null)
                    {
                        _createdObjectPadWM = new List<ObjectPadWindowManager>();
                    }
                    _createdObjectPadWM.Add(res);
                }
                return res;
            }
            return null;
        }

        protected override void Dispose(bool disposing)
        {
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
                    foreach (var ps in _createdPropertySheets)
                    {
                        ps.Dispose();
                    }
                }
            }
            base.Dispose(disposing);
        }

        public override bool FinishProcess()
        {
            return base.FinishProcess();
        }
        #endregion
    }
}

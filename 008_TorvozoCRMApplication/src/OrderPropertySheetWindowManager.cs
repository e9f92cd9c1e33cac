using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using System;

namespace Torvozo.CRMApplication
{
    /// <summary>
    ///  Class which represents a order window manager.
    /// </summary>
    public class OrderPropertySheetWindowManager : Torvozo.Application.PropertySheetWindowManager
    {
        #region attributes
        /// <summary>
        /// Kept in its own field so Dispose can release the control this manager created.
        /// </summary>
        private PropertySheetOrder _propertySheetControl;

        #endregion

        #region constructors
        /// <summary>
        /// Constructor of the class
        /// </summary>
        /// <param name="login">the login view</param>
        public OrderPropertySheetWindowManager(LoginView login, string orderId, bool forceReadOnly)
            : this(login, CRMServices.OrderServiceManager.MyInstance.GetFullView(login, orderId) as CRMServices.OrderView, forceReadOnly)
        {
        }

        /// <summary>
        /// Constructor of the class
        /// </summary>
        /// <param name="login">the login view</param>
        /// <param name="order">the order view</param>
        internal OrderPropertySheetWindowManager(LoginView login, CRMServices.OrderView order, bool forceReadOnly)
            : base(login, GetSecondaryWindowManager(order))
        {
            // A null view, or one of another type from the public constructor, leaves the window
            // with no selection and no property sheet.
            if (order != null)
            {

                this.SelectedObjects = new IStorableObject[] { new Order(this, login, order) };

                _propertySheetControl = HelperClass.CreatePropertySheetOrder(this, login, Order.OrderViewToShortView(order), forceReadOnly, false);
                this.PropertySheetControl = _propertySheetControl;

            }
        }

        #endregion

        #region IDisposable Members
        /// <summary>
        /// Dispose the OrderPropertySheetWindowManager
        /// </summary>
        /// <param name="disposing">True if the component has to be disposed</param>
        protected override void Dispose(bool disposing)
        {
            // Releases the sheet only on an explicit dispose and only once; the base class still
            // runs in every case.
            if (!this.Disposed & disposing)
            {
                // code for dispose the component
                if (_propertySheetControl != null)
                {
                    _propertySheetControl.Dispose();
                }
            }

            // calls the parent class dispose
            base.Dispose(disposing);
        }
        #endregion

        /// <summary>
        /// Pending and Produced orders each get their own secondary window manager. Any other
        /// status, and a null order, use the general order manager.
        /// </summary>
        private static SecondaryWindowManager GetSecondaryWindowManager(CRMServices.OrderView order)
        {
            if (order != null)
            {
                switch (order.Status)
                {
                    case CRMServices.OrderStatusEnum.Pending:
                        return HelperClass.PendingOrderSecondaryWindowManager;
                    case CRMServices.OrderStatusEnum.Produced:
                        return HelperClass.ProducedOrderSecondaryWindowManager;
                    default:
                        return HelperClass.OrderSecondaryWindowManager;
                }
            }
            else
            {
                return HelperClass.OrderSecondaryWindowManager;
            }
        }
    }
}

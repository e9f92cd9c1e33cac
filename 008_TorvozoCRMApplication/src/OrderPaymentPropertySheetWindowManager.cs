using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using System;

namespace Torvozo.CRMApplication
{
    /// <summary>
    ///  Class which represents a order payment window manager.
    /// </summary>
    public class OrderPaymentPropertySheetWindowManager : Torvozo.Application.PropertySheetWindowManager
    {
        #region attributes
        /// <summary>
        /// Kept in its own field so Dispose can release the control this manager created.
        /// </summary>
        private PropertySheetOrderPayment _propertySheetControl;

        #endregion

        #region constructors
        /// <summary>
        /// Constructor of the class
        /// </summary>
        /// <param name="login">the login view</param>
        public OrderPaymentPropertySheetWindowManager(LoginView login, string orderPaymentId, bool forceReadOnly)
            : this(login, CRMServices.OrderServiceManager.MyInstance.GetFullView(login, orderPaymentId) as CRMServices.OrderPaymentView, forceReadOnly)
        {
        }

        /// <summary>
        /// Constructor of the class
        /// </summary>
        /// <param name="login">the login view</param>
        /// <param name="orderPayment">the orderPayment view</param>
        internal OrderPaymentPropertySheetWindowManager(LoginView login, CRMServices.OrderPaymentView orderPayment, bool forceReadOnly)
            : base(login, HelperClass.OrderPaymentSecondaryWindowManager)
        {
            // A null view, or a view of another type from the public constructor, opens the window
            // without a selection or a property sheet.
            if (orderPayment != null)
            {

                this.SelectedObjects = new IStorableObject[] { new OrderPayment(this, login, orderPayment) };

                _propertySheetControl = HelperClass.CreatePropertySheetOrderPayment(this, login, OrderPayment.OrderPaymentViewToShortView(orderPayment), forceReadOnly, false);
                this.PropertySheetControl = _propertySheetControl;

            }
        }

        #endregion

        #region IDisposable Members
        /// <summary>
        /// Dispose the OrderPaymentPropertySheetWindowManager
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
    }
}

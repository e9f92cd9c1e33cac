using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using System;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Class which represents a B2C customer window manager.
    /// </summary>
    public class B2CCustomerPropertySheetWindowManager : Torvozo.Application.PropertySheetWindowManager
    {
        #region attributes
        /// <summary>
        /// Kept in its own field so Dispose can release the control this manager created.
        /// </summary>
        private PropertySheetB2CCustomer _propertySheetControl;

        #endregion

        #region constructors
        /// <summary>
        /// Constructor of the class
        /// </summary>
        /// <param name="login">the login view</param>
        public B2CCustomerPropertySheetWindowManager(LoginView login, string b2cCustomerId, bool forceReadOnly, bool calledByCashDesk)
            : this(login, CRMServices.B2CCustomerServiceManager.MyInstance.GetFullView(login, b2cCustomerId) as CRMServices.B2CCustomerView, forceReadOnly, calledByCashDesk)
        {
        }

        /// <summary>
        /// Constructor of the class
        /// </summary>
        /// <param name="login">the login view</param>
        /// <param name="b2cCustomer">the b2cCustomer view</param>
        internal B2CCustomerPropertySheetWindowManager(LoginView login, CRMServices.B2CCustomerView b2cCustomer, bool forceReadOnly, bool calledByCashDesk)
            : base(login, HelperClass.B2CCustomerSecondaryWindowManager)
        {
            // When the service returns no view, or one of another type, the window opens with no
            // selected object and no property sheet.
            if (b2cCustomer != null)
            {
                BasicB2CCustomer temporaryB2CCustomer = null;
                // The contact type picks the wrapper: B2COne gives B2CCustomer, B2BOne gives
                // B2BCustomer, and every other value, including any added later, falls through to
                // B2CCustomerGroup.
                if (b2cCustomer.ContactType == CRMServices.B2CCustomerContactTypeEnum.B2COne)
                {
                    temporaryB2CCustomer = new B2CCustomer(this, login, b2cCustomer, false);
                }
                else if (b2cCustomer.ContactType == CRMServices.B2CCustomerContactTypeEnum.B2BOne)
                {
                    temporaryB2CCustomer = new B2BCustomer(this, login, b2cCustomer, false);
                }
                else
                {
                    temporaryB2CCustomer = new B2CCustomerGroup(this, login, b2cCustomer, false);
                }
                // The selection holds the wrapper built above, so the sheet and the selection show
                // the same customer.
                this.SelectedObjects = new IStorableObject[] { temporaryB2CCustomer };
                // The short view is taken from the wrapper, not from the raw service view.
                _propertySheetControl = HelperClass.CreatePropertySheetB2CCustomer(this, login, BasicB2CCustomer.BasicB2CCustomerToShortView(temporaryB2CCustomer), forceReadOnly, false, calledByCashDesk);
                this.PropertySheetControl = _propertySheetControl;
            }
        }

        #endregion

        #region IDisposable Members
        /// <summary>
        /// Dispose the B2CCustomerPropertySheetWindowManager
        /// </summary>
        /// <param name="disposing">True if the component has to be disposed</param>
        protected override void Dispose(bool disposing)
        {
            // Non-short-circuit '&' evaluates both operands, which here has the same effect as
            // '&&'.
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

/*
 * Wraps an OrderPaymentView record so a form can bind to it. Each property reads and writes the
 * view's field and, on a real change, raises PropertyChanged and the base class's save-required
 * signal. Save, Delete, Clone and Retrieve pass the view and the stored login to the
 * OrderServiceManager singleton. Save and Delete first ask that service for the user's rights on a
 * short view of the record, and show the results through the window manager given at construction.
 * A successful save records the payment's Id in a static field shared by all instances.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using TorvoZo.Windows.Forms;

using Torvozo.Services;
using Torvozo.Application;
using Torvozo.CRMServices;
using TorvoZo.Resources.CashDeskServices;

namespace Torvozo.CRMApplication
{
    internal class OrderPayment : StorableObject, INotifyPropertyChanged
    {
        /// <summary>
        /// Shared by every OrderPayment. Save writes the Id of the last record whose rights check
        /// and update both passed, and the property below exposes it for reading and resetting.
        /// </summary>
        private static String _lastSavedObjectIdToSelect = null;

        private readonly LoginView _login;
        private readonly IWindowManager _windowManagerOwner = null;
        /// <summary>
        /// Backing record for every property. The constructor, Clone and Retrieve each put a new
        /// blank view here instead of null, so the getters and ToString can dereference it without
        /// checks.
        /// </summary>
        private OrderPaymentView _orderPaymentView = null;

        internal static String LastSavedObjectIdToSelect
        {
            get
            {
                return _lastSavedObjectIdToSelect;
            }

            set
            {
                _lastSavedObjectIdToSelect = value;
            }
        }

        public OrderPayment(IWindowManager windowManagerOwner, LoginView login, OrderPaymentView orderPaymentView)
        {
            this._login = login;
            _windowManagerOwner = windowManagerOwner;

            // A null argument yields a blank record rather than a null field, which keeps the
            // non-null rule above.
            _orderPaymentView = orderPaymentView != null ? orderPaymentView : new OrderPaymentView();
        }

        /// <summary>
        /// There is no setter: the value comes from the wrapped view and changes only when Retrieve
        /// replaces that view.
        /// </summary>
        public String Id
        {
            get
            {
                return _orderPaymentView.Id;
            }
        }

        #region Properties


        // B2C Customer
        public String B2CCustomerId
        {
            get
            {
                return _orderPaymentView.B2CCustomerId;
            }
            set
            {
                // Equal assignments are skipped, so rebinding the same value raises neither
                // PropertyChanged nor the save-required signal. Strings compare by content here,
                // so assigning an equal copy is also ignored; every setter below follows this
                // pattern.
                if (value != this.B2CCustomerId)
                {
                    _orderPaymentView.B2CCustomerId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("B2CCustomerId"));
                }
            }
        }

        // B2B Customer
        public String B2BCustomerId
        {
            get
            {
                return _orderPaymentView.B2BCustomerId;
            }
            set
            {
                if (value != this.B2BCustomerId)
                {
                    _orderPaymentView.B2BCustomerId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("B2BCustomerId"));
                }
            }
        }

        // Status
        public OrderStatusEnum Status
        {
            get
            {
                return _orderPaymentView.Status;
            }
            set
            {
                if (value != this.Status)
                {
                    _orderPaymentView.Status = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Status"));
                }
            }
        }

        // RegistrationDate
        public DateTime RegistrationDate
        {
            get
            {
                return _orderPaymentView.RegistrationDate;
            }
            set
            {
                // DateTime equality compares ticks only, so a value that differs only in Kind
                // counts as unchanged and raises nothing.
                if (value != this.RegistrationDate)
                {
                    _orderPaymentView.RegistrationDate = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("RegistrationDate"));
                }
            }
        }

        // InternalReference
        public String InternalReference
        {
            get
            {
                return _orderPaymentView.InternalReference;
            }
            set
            {
                if (value != this.InternalReference)
                {
                    _orderPaymentView.InternalReference = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("InternalReference"));
                }
            }
        }
        
        // ExternalReference
        public String ExternalReference
        {
            get
            {
                return _orderPaymentView.ExternalReference;
            }
            set
            {
                if (value != this.ExternalReference)
                {
                    _orderPaymentView.ExternalReference = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ExternalReference"));
                }
            }
        }

        #region Comment
        public String Comment
        {
            get
            {
                return _orderPaymentView.Comment;
            }
            set
            {
                if (value != this.Comment)
                {
                    _orderPaymentView.Comment = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Comment"));
                }
            }
        }
        #endregion

        public DateTime EncashmentDate
        {
            get
            {
                return _orderPaymentView.EncashmentDate;
            }
            set
            {
                if (value != this.EncashmentDate)
                {
                    _orderPaymentView.EncashmentDate = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("EncashmentDate"));
                }
            }
        }

        public DateTime OrderPaymentDate
        {
            get
            {
                return _orderPaymentView.OrderPaymentDate;
            }
            set
            {
                if (value != this.OrderPaymentDate)
                {
                    _orderPaymentView.OrderPaymentDate = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("OrderPaymentDate"));
                }
            }
        }
    
        public DateTime ValidityEndDate
        {
            get
            {
                return _orderPaymentView.ValidityEndDate;
            }
            set
            {
                if (value != this.ValidityEndDate)
                {
                    _orderPaymentView.ValidityEndDate = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ValidityEndDate"));
                }
            }
        }

        public Boolean ValidityEndDateUnknown
        {
            get
            {
                return _orderPaymentView.ValidityEndDateUnknown;
            }
            set
            {
                // This flag is stored separately from ValidityEndDate; setting one never changes
                // the other.
                if (value != this.ValidityEndDateUnknown)
                {
                    _orderPaymentView.ValidityEndDateUnknown = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ValidityEndDateUnknown"));
                }
            }
        }

        public String PaymentTypeId
        {
            get
            {
                return _orderPaymentView.PaymentTypeId;
            }
            set
            {
                if (value != this.PaymentTypeId)
                {
                    _orderPaymentView.PaymentTypeId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("PaymentTypeId"));
                }
            }
        }

        public String CurrencyId
        {
            get
            {
                return _orderPaymentView.CurrencyId;
            }
            set
            {
                if (value != this.CurrencyId)
                {
                    _orderPaymentView.CurrencyId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("CurrencyId"));
                }
            }
        }

        public Decimal CurrencyAmount
        {
            get
            {
                return _orderPaymentView.CurrencyAmount;
            }
            set
            {
                // Decimal equality ignores trailing zeros, so changing 10.0 to 10.00 counts as no
                // change and raises nothing.
                if (value != this.CurrencyAmount)
                {
                    _orderPaymentView.CurrencyAmount = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("CurrencyAmount"));
                }
            }
        }
        #endregion

        // ------------------ 
        // Own implementation
        // ------------------
        #region Implementation
        public override object UniqueId
        {
            get
            {
                // The identity used by the base class is the wrapped view's Id string.
                return this.Id;
            }
        }

        public override Object Clone()
        {
            // The service produces the copy, and the cast throws if it returns another type. A
            // null result falls back to a blank record, so a clone may carry no data.
            OrderPaymentView orderPaymentViewClone = (OrderPaymentView) OrderServiceManager.MyInstance.DuplicateObject(_login, _orderPaymentView);
            if (orderPaymentViewClone == null)
                orderPaymentViewClone = new OrderPaymentView();
            // The clone shares this instance's window manager and login.
            return new OrderPayment(_windowManagerOwner, _login, orderPaymentViewClone);
        }

        public override void Save()
        {
            // Rights are checked against a short view (Id, internal reference, text) for the
            // Update function.
            ValidationView operationRightsValidationView = OrderServiceManager.MyInstance.GetObjectRight(_login, OrderPaymentViewToShortView(_orderPaymentView), ObjectFunctionEnum.Update);
            ValidationView resultValidationView = null;
            // A null rights result counts as permission, so the update runs. A result whose Value
            // is false sends no update and leaves resultValidationView null.
            if (operationRightsValidationView == null || operationRightsValidationView.Value)
                resultValidationView = OrderServiceManager.MyInstance.UpdateObject(_login, _orderPaymentView);

            // In order to toggle Save Button
            foreach (System.Reflection.PropertyInfo property in (typeof(Order)).GetProperties())
            {
                // Each name goes through OnPropertyChanged, so listeners get one PropertyChanged
                // and one save-required signal per property found by reflection, whether or not
                // the update ran.
                OnPropertyChanged(new PropertyChangedEventArgs(property.Name));
            }
            
            // Both results go to the message helper, rights first, even when the update was
            // skipped and its result is null.
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, operationRightsValidationView);
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, resultValidationView);
            // If rights are null and the update result's Value is true, this Id is stored. If the
            // rights Value is false, the stored Id stays as it was.
            if ((operationRightsValidationView == null || operationRightsValidationView.Value) &&
                (resultValidationView == null || resultValidationView.Value))
            {
                LastSavedObjectIdToSelect = this.Id;
            }
        }

        public override void Delete()
        {
            // This is the same rights lookup as Save but for Delete. Its message is shown before
            // removal is attempted, whereas Save shows it after the update.
            ValidationView operationRightsValidationView = OrderServiceManager.MyInstance.GetObjectRight(_login, OrderPaymentViewToShortView(_orderPaymentView), ObjectFunctionEnum.Delete);
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, operationRightsValidationView);
            ValidationView resultValidationView = null;
            // The same null-as-permission rule as Save applies, and nothing records a selection
            // after removal.
            if (operationRightsValidationView == null || operationRightsValidationView.Value)
                resultValidationView = OrderServiceManager.MyInstance.RemoveObject(_login, _orderPaymentView);
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, resultValidationView);
        }

        public override void Retrieve()
        {
            // The Id is read from the current view before that view is replaced. If the service
            // returns null, the record becomes blank and later Id reads come from that blank view.
            _orderPaymentView = (OrderPaymentView)OrderServiceManager.MyInstance.GetFullView(_login, this.Id);
            if (_orderPaymentView == null)
            {
                _orderPaymentView = new OrderPaymentView();
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            // Subscribers are checked before invoking; the save-required signal below is raised
            // either way.
            if (PropertyChanged != null)
                PropertyChanged(this, e);
            // Runs after the listeners, on every property change and on every notification Save
            // sends.
            base.OnSaveRequired(EventArgs.Empty);
        }

        public override string ToString()
        {
            // The text comes from the view's StringRepresentation, not from any other property of
            // this object.
            return _orderPaymentView.StringRepresentation;
        }

        internal static OrderPaymentView OrderPaymentToOrderPaymentView(OrderPayment orderPayment)
        {
            // Builds a new view field by field rather than returning the wrapped one, so later
            // changes to the result do not reach this object.
            if (orderPayment == null) return null;
            OrderPaymentView orderPaymentView = new OrderPaymentView();
            orderPaymentView.B2BCustomerId = orderPayment.B2BCustomerId;
            orderPaymentView.B2CCustomerId = orderPayment.B2CCustomerId;
            orderPaymentView.Comment = orderPayment.Comment;
            orderPaymentView.CurrencyAmount = orderPayment.CurrencyAmount;
            orderPaymentView.CurrencyId = orderPayment.CurrencyId;
            orderPaymentView.EncashmentDate = orderPayment.EncashmentDate;
            orderPaymentView.ExternalReference = orderPayment.ExternalReference;
            orderPaymentView.Id = orderPayment.Id;
            orderPaymentView.InternalReference = orderPayment.InternalReference;
            orderPaymentView.OrderPaymentDate = orderPayment.OrderPaymentDate;
            orderPaymentView.PaymentTypeId = orderPayment.PaymentTypeId;
            orderPaymentView.RegistrationDate = orderPayment.RegistrationDate;
            orderPaymentView.Status = orderPayment.Status;
            // The copied text is ToString's result, which is the wrapped view's
            // StringRepresentation.
            orderPaymentView.StringRepresentation = orderPayment.ToString();
            orderPaymentView.ValidityEndDate = orderPayment.ValidityEndDate;
            orderPaymentView.ValidityEndDateUnknown = orderPayment.ValidityEndDateUnknown;
            return orderPaymentView;
        }

        /// <summary>
        /// Save and Delete use this to describe the record in rights checks; ShortName takes the
        /// internal reference.
        /// </summary>
        internal static ShortView OrderPaymentViewToShortView(OrderPaymentView orderPayment)
        {
            if (orderPayment == null) return null;
            ShortView shortView = new ShortView();
            shortView.Id = orderPayment.Id;
            shortView.ShortName = orderPayment.InternalReference;
            // This calls the view's own ToString, whereas OrderPaymentToShortView below calls
            // OrderPayment.ToString, which returns the view's StringRepresentation.
            shortView.StringRepresentation = orderPayment.ToString();
            return shortView;
        }

        internal static ShortView OrderPaymentToShortView(OrderPayment orderPayment)
        {
            // The mapping is the same but starts from the wrapper; a null argument yields null in
            // both helpers.
            if (orderPayment == null) return null;
            ShortView shortView = new ShortView();
            shortView.Id = orderPayment.Id;
            shortView.ShortName = orderPayment.InternalReference;
            shortView.StringRepresentation = orderPayment.ToString();
            return shortView;
        }

        #endregion
    }
}

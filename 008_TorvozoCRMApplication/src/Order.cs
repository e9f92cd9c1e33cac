/*
 * Wraps an order record (an OrderView) so that forms can bind to it and have it stored through the
 * order service. Each bound property reads and writes the wrapped view and raises PropertyChanged
 * only when the value really differs. Every raise also calls OnSaveRequired. Save, Delete,
 * Retrieve and Clone call OrderServiceManager.MyInstance with the stored login, and HelperClass
 * shows their ValidationView results through the window manager. Save checks the write right, then
 * stores the operation lines, then the order itself, each step only if the one before passed; on
 * full success it records the Id in a static shared by all orders. Static helpers turn an Order or
 * OrderView into a fresh OrderView or ShortView.
 */
using System;
using Torvozo.Services;
using Torvozo.Application;
using TorvoZo.Windows.Forms;
using System.ComponentModel;
using Torvozo.CRMServices;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// All scalar order data lives in the wrapped OrderView; the operation lines are held apart in
    /// _operations and are sent alongside the view on Save.
    /// </summary>
    class Order : StorableObject, INotifyPropertyChanged
    {
        #region BindingFields 

        //used to set focus to the newly saved object after saving
        private static string _lastSavedObjectIdToSelect = null;
        #endregion

        #region Fields

        /// <summary>
        /// Passed as the first argument to every OrderServiceManager call made by this class.
        /// </summary>
        readonly LoginView _login;
        /// <summary>
        /// Receives every validation message this class shows, and is handed on unchanged to
        /// clones.
        /// </summary>
        readonly IWindowManager _windowManagerOwner;

        /// <summary>
        /// Never null once the constructor, Retrieve or Clone has run, because each substitutes a
        /// new OrderView when given or returned null.
        /// </summary>
        OrderView _orderView;
        /// <summary>
        /// The constructor does not set this, so it stays null until Operations is assigned; Save
        /// passes it as it is to UpdateOrderOperations.
        /// </summary>
        OrderOperationView[] _operations;
        #endregion

        #region Properties

        /// <summary>
        /// Static, so one value is shared by every Order and derived instance; Save writes it only
        /// after all three of its checks pass, and nothing here resets it.
        /// </summary>
        internal static string LastSavedObjectIdToSelect
        {
            get { return _lastSavedObjectIdToSelect; }
            set { _lastSavedObjectIdToSelect = value; }
        }
        /// <summary>
        /// Read only access to its Id, required to save/retrieve order
        /// </summary>
        public string Id
        {
            // Has no setter; it changes only when _orderView is replaced, as in Retrieve.
            get { return _orderView.Id; }
        }


        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public string B2CCustomerId
        {
            get { return _orderView.B2CCustomerId; }
            set
            {
                // Values are compared before writing, so assigning the current value raises
                // nothing; strings compare by content, so null and "" count as different and
                // switching between them raises the event.
                if (value != this.B2CCustomerId)
                {
                    // The view is updated before the event is raised, so a handler that reads
                    // B2CCustomerId back sees the new value.
                    _orderView.B2CCustomerId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("B2CCustomerId"));
                }
            }
        }

        [
        Browsable(false), 
        DescriptionAttribute("")
        ]
        public string B2BCustomerId
        {
            get { return _orderView.B2BCustomerId; }
            set
            {
                if (value != this.B2BCustomerId)
                {
                    _orderView.B2BCustomerId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("B2BCustomerId"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public string Voucher
        {
            get { return _orderView.Voucher; }
            set
            {
                if (value != this.Voucher)
                {
                    _orderView.Voucher = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Voucher"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public OrderStatusEnum Status
        {
            get { return _orderView.Status; }
            set
            {
                // Enum values compare by their underlying number, so only a real change of status
                // raises the event.
                if (value != this.Status)
                {
                    _orderView.Status = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Status"));
                }
            }
        }
        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public DateTime RegistrationDate
        {
            get { return _orderView.RegistrationDate; }
            set
            {
                // DateTime compares by ticks, so a change of time alone, with the same day, still
                // counts as a change.
                if (value != this.RegistrationDate)
                {
                    _orderView.RegistrationDate = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("RegistrationDate"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public string InternalReference
        {
            get { return _orderView.InternalReference; }
            set
            {
                if (value != this.InternalReference)
                {
                    _orderView.InternalReference = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("InternalReference"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public string ExternalReference
        {
            get { return _orderView.ExternalReference; }
            set
            {
                if (value != this.ExternalReference)
                {
                    _orderView.ExternalReference = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("ExternalReference"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public string Comment
        {
            get { return _orderView.Comment; }
            set
            {
                if (value != this.Comment)
                {
                    _orderView.Comment = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Comment"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public DateTime IssuingDate
        {
            get { return _orderView.IssuingDate; }
            set
            {
                if (value != this.IssuingDate)
                {
                    _orderView.IssuingDate = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("IssuingDate"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public string SourceId
        {
            get { return _orderView.SourceId; }
            set
            {
                if (value != this.SourceId)
                {
                    _orderView.SourceId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("SourceId"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public string RejectionReasonId
        {
            get { return _orderView.RejectionReasonId; }
            set
            {
                if (value != this.RejectionReasonId)
                {
                    _orderView.RejectionReasonId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("RejectionReasonId"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public string LocationId
        {
            get { return _orderView.LocationId; }
            set
            {
                if (value != this.LocationId)
                {
                    _orderView.LocationId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("LocationId"));
                }
            }
        }
        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public DateTime OrderDate
        {
            get { return _orderView.OrderDate; }
            set
            {
                if (value != this.OrderDate)
                {
                    _orderView.OrderDate = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("OrderDate"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public DateTime DeliveryDate
        {
            get { return _orderView.DeliveryDate; }
            set
            {
                if (value != this.DeliveryDate)
                {
                    _orderView.DeliveryDate = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("DeliveryDate"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public bool DeliveryDateUnknown
        {
            get { return _orderView.DeliveryDateUnknown; }
            set
            {
                // Same guard as the other setters: only a flip of the flag raises the event.
                if (value != this.DeliveryDateUnknown)
                {
                    _orderView.DeliveryDateUnknown = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("DeliveryDateUnknown"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public DateTime ExpiryDate
        {
            get { return _orderView.ExpiryDate; }
            set
            {
                if (value != this.ExpiryDate)
                {
                    _orderView.ExpiryDate = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("ExpiryDate"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public OrderConformityStatusEnum ConformityStatus
        {
            get { return _orderView.ConformityStatus; }
            set
            {
                if (value != this.ConformityStatus)
                {
                    _orderView.ConformityStatus = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("ConformityStatus"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public OrderDeliveryModeEnum DeliveryMode
        {
            get { return _orderView.DeliveryMode; }
            set
            {
                if (value != this.DeliveryMode)
                {
                    _orderView.DeliveryMode = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("DeliveryMode"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public string DeliveryContactId
        {
            get { return _orderView.DeliveryContactId; }
            set
            {
                if (value != this.DeliveryContactId)
                {
                    _orderView.DeliveryContactId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("DeliveryContactId"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public string Address1
        {
            get { return _orderView.Address1; }
            set
            {
                if (value != this.Address1)
                {
                    _orderView.Address1 = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Address1"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public string Address2
        {
            get { return _orderView.Address2; }
            set
            {
                if (value != this.Address2)
                {
                    _orderView.Address2 = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Address2"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public string Address3
        {
            get { return _orderView.Address3; }
            set
            {
                if (value != this.Address3)
                {
                    _orderView.Address3 = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Address3"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public string Address4
        {
            get { return _orderView.Address4; }
            set
            {
                if (value != this.Address4)
                {
                    _orderView.Address4 = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Address4"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public string ZipCode
        {
            get { return _orderView.ZipCode; }
            set
            {
                if (value != this.ZipCode)
                {
                    _orderView.ZipCode = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("ZipCode"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public string Town
        {
            get { return _orderView.Town; }
            set
            {
                if (value != this.Town)
                {
                    _orderView.Town = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Town"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public string CountryId
        {
            get { return _orderView.CountryId; }
            set
            {
                if (value != this.CountryId)
                {
                    _orderView.CountryId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("CountryId"));
                }
            }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public decimal TotalAmount
        {
            // Read-only: the total comes only from the wrapped view and never raises
            // PropertyChanged by itself; bindings see it refreshed only by the forced loop in
            // Save.
            get { return _orderView.TotalAmount; }
        }

        [
        Browsable(false),
        DescriptionAttribute("")
        ]
        public OrderOperationView[] Operations
        {
            get { return _operations; }
            // Unlike the other setters, this raises no PropertyChanged and does not call
            // OnSaveRequired.
            set { _operations = value; }
        }
        #endregion

        #region Constructor
        /// <summary>
        /// The login and window manager are fixed for the life of the object; a null orderView
        /// gives an empty order.
        /// </summary>
        public Order(IWindowManager windowManagerOwner, LoginView login, OrderView orderView)
        {
            _login = login;
            _windowManagerOwner = windowManagerOwner;
            _orderView = (orderView != null) ? orderView : new OrderView();
        }
        #endregion
        #region ObjectOverride

        /// <summary>
        /// The boxed Id string serves as the key from the base class, so two wrappers of views with
        /// the same Id share it.
        /// </summary>
        public override object UniqueId
        {
            get { return this.Id; }
        }

        public override object Clone()
        {
            // The service builds the copy; a null result gives a blank OrderView instead of a
            // failure.
            OrderView newOrder = (OrderView)OrderServiceManager.MyInstance.DuplicateObject(_login, _orderView);
            if (newOrder == null)
                newOrder = new OrderView();

            // The clone shares this order's login and window manager but starts with no operations
            // array.
            return new Order(_windowManagerOwner, _login, newOrder);
        }

        public override void Save()
        {
            // The right is checked against a ShortView built from the current view, not against
            // the Order itself.
            ValidationView rightValidation = OrderServiceManager.MyInstance.GetObjectRight(_login, OrderViewToShortView(_orderView), ObjectFunctionEnum.Write);
            ValidationView updateValidation = null;
            ValidationView operationsValidation = null;
            
            // A null validation counts as success here and in every later check.
            if (rightValidation == null || rightValidation.Value)
            {
                // Operations are stored first; the order itself is updated only if that step
                // passes, so a failed operations update leaves updateValidation null.
                operationsValidation = OrderServiceManager.MyInstance.UpdateOrderOperations(_login, _orderView, _operations);

                if (operationsValidation == null || operationsValidation.Value)
                {
                    updateValidation = OrderServiceManager.MyInstance.UpdateObject(_login, _orderView);
                }
            }

            // Force update
            // Reason : UI refresh issue
            foreach (System.Reflection.PropertyInfo p in typeof(Order).GetProperties())
            {
                // Runs whether or not the save succeeded, once for each public property of Order,
                // inherited and read-only ones included; each call also calls OnSaveRequired
                // through OnPropertyChanged.
                OnPropertyChanged(new PropertyChangedEventArgs(p.Name));
            }
            
            // Messages are shown in the order right, update, operations, which is not the order in
            // which the calls ran; values that were never set are passed as null.
            HelperClass.ShowValidationViewMessage(_windowManagerOwner, rightValidation);
            HelperClass.ShowValidationViewMessage(_windowManagerOwner, updateValidation);
            HelperClass.ShowValidationViewMessage(_windowManagerOwner, operationsValidation);

            // Example: right granted and operations failed gives updateValidation null (passes)
            // but operationsValidation false, so the Id is not recorded.
            if (rightValidation == null || rightValidation.Value)
            {
                if (updateValidation == null || updateValidation.Value)
                {
                    if (operationsValidation == null || operationsValidation.Value)
                    {
                        Order.LastSavedObjectIdToSelect = this.Id;
                    }
                }
            }
        }

        public override void Delete()
        {
            // Delete asks for the Delete right, using the same ShortView conversion as Save.
            ValidationView rightValidation = OrderServiceManager.MyInstance.GetObjectRight(_login, OrderViewToShortView(_orderView), ObjectFunctionEnum.Delete);
            // The right message is shown before the removal is attempted, so a refusal is reported
            // on its own.
            HelperClass.ShowValidationViewMessage(_windowManagerOwner, rightValidation);
           
            ValidationView removeValidation = null;

            // Removal runs only if the right is granted or none was returned.
            if (rightValidation == null || rightValidation.Value)
            {
                removeValidation = OrderServiceManager.MyInstance.RemoveObject(_login, _orderView);
            }

            // When the right was refused, removeValidation is still null here.
            HelperClass.ShowValidationViewMessage(_windowManagerOwner, removeValidation);
        }

        public override void Retrieve()
        {
            // Reloads by the current Id and replaces the whole view; _operations is left as it was
            // and no PropertyChanged is raised.
            _orderView = (OrderView)OrderServiceManager.MyInstance.GetFullView(_login, this.Id);
            // On a null result the order falls back to a blank view, so Id and every other
            // property then read that blank view's values.
            if (_orderView == null)
                _orderView = new OrderView();
        }

        /// <summary>
        /// Raised by every changed setter and, after Save, once for each public property.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;
        #endregion
        #region BindingMethods

        
        /// <summary>
        /// Changes the given item directly, whether or not it belongs to _operations, and raises no
        /// PropertyChanged; only OnSaveRequired is called, and the change is stored on the next
        /// Save through UpdateOrderOperations.
        /// </summary>
        public void UpdateOperationItem(OrderOperationItemView operationItem, OrderConformityStatusEnum conformityStatus, string rejectionReasonId)
        {
            operationItem.ConformityStatus = conformityStatus;            
            operationItem.RejectionReasonId = rejectionReasonId;
            OnSaveRequired(EventArgs.Empty);
        }
 
        #endregion
        #region Protected
        protected void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            // Without subscribers the event is skipped.
            if (this.PropertyChanged != null)
                this.PropertyChanged(this, e);

            // Called even when nothing is subscribed, so every property change also calls
            // OnSaveRequired.
            OnSaveRequired(EventArgs.Empty);
        }
        #endregion
        public override string ToString()
        {
            // Returns the view's stored StringRepresentation; OrderToOrderView and
            // OrderToShortView take their text from here.
            return _orderView.StringRepresentation;
        }

        /// <summary>
        /// Builds a new OrderView from the Order's public properties rather than returning the
        /// wrapped one; null gives null, and operation lines are not carried over.
        /// </summary>
        internal static OrderView OrderToOrderView(Order order)
        {
            if (order == null)
                return null;

            OrderView orderView = new OrderView();
         
            orderView.Address1 = order.Address1;
            orderView.Address2 = order.Address2;
            orderView.Address3 = order.Address3;
            orderView.Address4 = order.Address4;
            orderView.B2BCustomerId = order.B2BCustomerId;
            orderView.B2CCustomerId = order.B2CCustomerId;
            orderView.Comment = order.Comment;
            orderView.CountryId = order.CountryId;
            orderView.DeliveryDate = order.DeliveryDate;
            orderView.DeliveryDateUnknown = order.DeliveryDateUnknown;
            orderView.ExternalReference = order.ExternalReference;
            orderView.Id = order.Id;
            orderView.InternalReference = order.InternalReference;
            orderView.IssuingDate = order.IssuingDate;
            orderView.DeliveryMode = order.DeliveryMode;
            orderView.ConformityStatus = order.ConformityStatus;
            orderView.LocationId = order.LocationId;
            orderView.OrderDate = order.OrderDate;
            orderView.RegistrationDate = order.RegistrationDate;
            orderView.RejectionReasonId = order.RejectionReasonId;
            orderView.SourceId = order.SourceId;
            orderView.Status = order.Status;
            // This is the wrapped view's StringRepresentation, read through Order.ToString.
            orderView.StringRepresentation = order.ToString();
            orderView.Town = order.Town;
            // Copied from the wrapped view, since TotalAmount has no setter on Order.
            orderView.TotalAmount = order.TotalAmount;
            orderView.ExpiryDate = order.ExpiryDate;
            orderView.Voucher = order.Voucher;
            orderView.ZipCode = order.ZipCode;            
            orderView.DeliveryContactId = order.DeliveryContactId;
            // Exact type test: only an instance whose runtime type is Quote gets true, so a type
            // derived from Quote would get false.
            orderView.IsQuote = (order.GetType() == typeof(Quote)); 
            return orderView;
        }

        /// <summary>
        /// Used by Save and Delete for the rights check; null gives null.
        /// </summary>
        internal static ShortView OrderViewToShortView(OrderView order)
        {
            if (order == null)
                return null;

            ShortView view = new ShortView();
            view.Id = order.Id;
            view.ShortName = order.InternalReference;
            // Calls OrderView.ToString rather than reading its StringRepresentation property,
            // unlike OrderToShortView, which goes through Order.ToString.
            view.StringRepresentation = order.ToString();
            return view;
        }

        /// <summary>
        /// Same fields as OrderViewToShortView, but read through the Order's properties; null gives
        /// null.
        /// </summary>
        internal static ShortView OrderToShortView(Order order)
        {
            if (order == null)
                return null;

            ShortView view = new ShortView();
            view.Id = order.Id;
            // The internal reference serves as the short name, so an order without one gives a
            // ShortView with no short name.
            view.ShortName = order.InternalReference;
            view.StringRepresentation = order.ToString();
            return view;
        }
    }
}

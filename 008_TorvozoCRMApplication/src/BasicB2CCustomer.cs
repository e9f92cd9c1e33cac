/*
 * Keeps one B2CCustomerView as the working copy behind a set of bindable customer properties, and
 * relays each edit to listeners and to the save tracking of StorableObject. Save, Delete and
 * Retrieve go through B2CCustomerServiceManager.MyInstance. Save and Delete first ask for the
 * object right, using a ShortView built from this wrapper; a null right counts as granted, and the
 * resulting validations are shown to the owning window manager. Create picks the concrete subclass
 * from the view, and Clone calls it with a copy of the view, so the clone and the source never
 * share a view. Retrieve replaces the held view with the server's, and later reads come from it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Torvozo.CRMServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Wraps a B2CCustomerView and exposes its fields for binding, as Order does for orders. Every
    /// change raises PropertyChanged and then OnSaveRequired. B2CCustomer, B2BCustomer and
    /// B2CCustomerGroup tell the contact types apart.
    /// </summary>
    internal abstract class BasicB2CCustomer : StorableObject, INotifyPropertyChanged
    {
        /// <summary>
        /// Session handed to every service call; it is fixed for the wrapper's lifetime and passed
        /// on to clones.
        /// </summary>
        readonly LoginView _login;
        /// <summary>
        /// Window manager that receives the validation messages from Save and Delete; Clone passes
        /// it on to the new wrapper.
        /// </summary>
        readonly IWindowManager _windowManagerOwner;
        /// <summary>
        /// The only store of the customer's data: every property reads or writes it, and Retrieve
        /// replaces it. It is never null, because both the constructor and Retrieve fall back to an
        /// empty view.
        /// </summary>
        B2CCustomerView _b2cCustomerView;

        /// <summary>
        /// Protected, so instances come from Create or from a subclass. isObjectCreating marks a
        /// customer that has not been stored yet, and it stays true until a Save succeeds.
        /// </summary>
        protected BasicB2CCustomer(IWindowManager windowManagerOwner, LoginView login, B2CCustomerView b2cCustomerView, bool isObjectCreating)
        {
            _login = login;
            _windowManagerOwner = windowManagerOwner;
            // A null view is replaced by an empty one, so every getter below can dereference
            // _b2cCustomerView without a check.
            _b2cCustomerView = (b2cCustomerView != null) ? b2cCustomerView : new B2CCustomerView();
            IsObjectCreating = isObjectCreating;
        }

        /// <summary>
        /// Raised by OnPropertyChanged after the new value is already in the view, and before
        /// OnSaveRequired.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>True while the customer is being created (not yet saved once).</summary>
        public bool IsObjectCreating { get; private set; }

        /// <summary>
        /// Read-only. The identifier comes from the view, and it also serves as UniqueId, as the
        /// key for Retrieve and as the Id of the ShortView used for rights checks.
        /// </summary>
        public string Id
        {
            get { return _b2cCustomerView.Id; }
        }

        public B2CCustomerContactTypeEnum ContactType
        {
            get { return _b2cCustomerView.ContactType; }
        }

        /// <summary>
        /// No setter and no change notification for the attribute types; the value is whatever the
        /// held view returns.
        /// </summary>
        public Dictionary<string, AttributeTypeView> GenericAttributeTypes
        {
            get { return _b2cCustomerView.GenericAttributeTypes; }
        }

        /// <summary>
        /// Pattern shared by every editable property below: a value equal to the current one is
        /// ignored, so rebinding the same value raises no event and does not mark the object as
        /// needing a save.
        /// </summary>
        public string InternalReference
        {
            get { return _b2cCustomerView.InternalReference; }
            set
            {
                // String != compares by value, so setting "ABC" over "ABC" does nothing. null and
                // "" are not equal, so going from null to an empty string does raise
                // PropertyChanged.
                if (value != this.InternalReference)
                {
                    _b2cCustomerView.InternalReference = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("InternalReference"));
                }
            }
        }

        public string ExternalReference
        {
            get { return _b2cCustomerView.ExternalReference; }
            set
            {
                if (value != this.ExternalReference)
                {
                    _b2cCustomerView.ExternalReference = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("ExternalReference"));
                }
            }
        }

        public string LastName
        {
            get { return _b2cCustomerView.LastName; }
            set
            {
                if (value != this.LastName)
                {
                    _b2cCustomerView.LastName = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("LastName"));
                }
            }
        }

        public string FirstName
        {
            get { return _b2cCustomerView.FirstName; }
            set
            {
                if (value != this.FirstName)
                {
                    _b2cCustomerView.FirstName = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("FirstName"));
                }
            }
        }

        /// <summary>
        /// The identifier properties such as B2CCustomerTypeId, NationalityId, HeadingId and
        /// CountryId only store the given id in the view; nothing here checks it against a list.
        /// </summary>
        public string B2CCustomerTypeId
        {
            get { return _b2cCustomerView.B2CCustomerTypeId; }
            set
            {
                if (value != this.B2CCustomerTypeId)
                {
                    _b2cCustomerView.B2CCustomerTypeId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("B2CCustomerTypeId"));
                }
            }
        }

        public string NationalityId
        {
            get { return _b2cCustomerView.NationalityId; }
            set
            {
                if (value != this.NationalityId)
                {
                    _b2cCustomerView.NationalityId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("NationalityId"));
                }
            }
        }

        public string HeadingId
        {
            get { return _b2cCustomerView.HeadingId; }
            set
            {
                if (value != this.HeadingId)
                {
                    _b2cCustomerView.HeadingId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("HeadingId"));
                }
            }
        }

        public string CountryId
        {
            get { return _b2cCustomerView.CountryId; }
            set
            {
                if (value != this.CountryId)
                {
                    _b2cCustomerView.CountryId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("CountryId"));
                }
            }
        }

        /// <summary>
        /// B2BCustomerId and FamilyId only change the id held in the view; the linked objects
        /// themselves are not touched here.
        /// </summary>
        public string B2BCustomerId
        {
            get { return _b2cCustomerView.B2BCustomerId; }
            set
            {
                if (value != this.B2BCustomerId)
                {
                    _b2cCustomerView.B2BCustomerId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("B2BCustomerId"));
                }
            }
        }

        public string FamilyId
        {
            get { return _b2cCustomerView.FamilyId; }
            set
            {
                if (value != this.FamilyId)
                {
                    _b2cCustomerView.FamilyId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("FamilyId"));
                }
            }
        }

        public bool FamilyHead
        {
            get { return _b2cCustomerView.FamilyHead; }
            set
            {
                if (value != this.FamilyHead)
                {
                    _b2cCustomerView.FamilyHead = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("FamilyHead"));
                }
            }
        }

        public string FiliationBondId
        {
            get { return _b2cCustomerView.FiliationBondId; }
            set
            {
                if (value != this.FiliationBondId)
                {
                    _b2cCustomerView.FiliationBondId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("FiliationBondId"));
                }
            }
        }

        public B2CCustomerKindEnum Kind
        {
            get { return _b2cCustomerView.Kind; }
            set
            {
                if (value != this.Kind)
                {
                    _b2cCustomerView.Kind = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Kind"));
                }
            }
        }

        /// <summary>
        /// DateTime compares ticks, so the same day with a different time of day counts as a change
        /// and requires a save.
        /// </summary>
        public DateTime BirthDate
        {
            get { return _b2cCustomerView.BirthDate; }
            set
            {
                if (value != this.BirthDate)
                {
                    _b2cCustomerView.BirthDate = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("BirthDate"));
                }
            }
        }

        /// <summary>
        /// Kept apart from BirthDate: changing this flag neither clears nor adjusts the stored
        /// date.
        /// </summary>
        public bool BirthDateUnknown
        {
            get { return _b2cCustomerView.BirthDateUnknown; }
            set
            {
                if (value != this.BirthDateUnknown)
                {
                    _b2cCustomerView.BirthDateUnknown = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("BirthDateUnknown"));
                }
            }
        }

        public string Address1
        {
            get { return _b2cCustomerView.Address1; }
            set
            {
                if (value != this.Address1)
                {
                    _b2cCustomerView.Address1 = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Address1"));
                }
            }
        }

        public string Address2
        {
            get { return _b2cCustomerView.Address2; }
            set
            {
                if (value != this.Address2)
                {
                    _b2cCustomerView.Address2 = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Address2"));
                }
            }
        }

        public string Address3
        {
            get { return _b2cCustomerView.Address3; }
            set
            {
                if (value != this.Address3)
                {
                    _b2cCustomerView.Address3 = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Address3"));
                }
            }
        }

        public string Address4
        {
            get { return _b2cCustomerView.Address4; }
            set
            {
                if (value != this.Address4)
                {
                    _b2cCustomerView.Address4 = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Address4"));
                }
            }
        }

        public string ZipCode
        {
            get { return _b2cCustomerView.ZipCode; }
            set
            {
                if (value != this.ZipCode)
                {
                    _b2cCustomerView.ZipCode = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("ZipCode"));
                }
            }
        }

        public string Town
        {
            get { return _b2cCustomerView.Town; }
            set
            {
                if (value != this.Town)
                {
                    _b2cCustomerView.Town = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Town"));
                }
            }
        }

        public bool BadAddress
        {
            get { return _b2cCustomerView.BadAddress; }
            set
            {
                if (value != this.BadAddress)
                {
                    _b2cCustomerView.BadAddress = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("BadAddress"));
                }
            }
        }

        public string PhoneNumber
        {
            get { return _b2cCustomerView.PhoneNumber; }
            set
            {
                if (value != this.PhoneNumber)
                {
                    _b2cCustomerView.PhoneNumber = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("PhoneNumber"));
                }
            }
        }

        public string MobilePhoneNumber
        {
            get { return _b2cCustomerView.MobilePhoneNumber; }
            set
            {
                if (value != this.MobilePhoneNumber)
                {
                    _b2cCustomerView.MobilePhoneNumber = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("MobilePhoneNumber"));
                }
            }
        }

        public string FaxNumber
        {
            get { return _b2cCustomerView.FaxNumber; }
            set
            {
                if (value != this.FaxNumber)
                {
                    _b2cCustomerView.FaxNumber = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("FaxNumber"));
                }
            }
        }

        public string EMail
        {
            get { return _b2cCustomerView.EMail; }
            set
            {
                if (value != this.EMail)
                {
                    _b2cCustomerView.EMail = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("EMail"));
                }
            }
        }

        /// <summary>
        /// Image is a reference type, so a different Image object with identical pixels still
        /// counts as a change and raises PropertyChanged.
        /// </summary>
        public System.Drawing.Image Photo
        {
            get { return _b2cCustomerView.Photo; }
            set
            {
                if (value != this.Photo)
                {
                    _b2cCustomerView.Photo = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Photo"));
                }
            }
        }

        public string Comment
        {
            get { return _b2cCustomerView.Comment; }
            set
            {
                if (value != this.Comment)
                {
                    _b2cCustomerView.Comment = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Comment"));
                }
            }
        }

        /// <summary>
        /// The three mailing flags are independent; setting one leaves the others unchanged.
        /// </summary>
        public bool MailingAllowed
        {
            get { return _b2cCustomerView.MailingAllowed; }
            set
            {
                if (value != this.MailingAllowed)
                {
                    _b2cCustomerView.MailingAllowed = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("MailingAllowed"));
                }
            }
        }

        public bool CommercialMailingAllowed
        {
            get { return _b2cCustomerView.CommercialMailingAllowed; }
            set
            {
                if (value != this.CommercialMailingAllowed)
                {
                    _b2cCustomerView.CommercialMailingAllowed = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("CommercialMailingAllowed"));
                }
            }
        }

        public bool ThirdPartMailingAllowed
        {
            get { return _b2cCustomerView.ThirdPartMailingAllowed; }
            set
            {
                if (value != this.ThirdPartMailingAllowed)
                {
                    _b2cCustomerView.ThirdPartMailingAllowed = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("ThirdPartMailingAllowed"));
                }
            }
        }

        public CardQuantityEnum CardsQuantityAllowed
        {
            get { return _b2cCustomerView.CardsQuantityAllowed; }
            set
            {
                if (value != this.CardsQuantityAllowed)
                {
                    _b2cCustomerView.CardsQuantityAllowed = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("CardsQuantityAllowed"));
                }
            }
        }

        /// <summary>
        /// Same value as Id, boxed as object, so two wrappers over views with equal Ids share a
        /// UniqueId.
        /// </summary>
        public override object UniqueId
        {
            get { return this.Id; }
        }

        /// <summary>
        /// Create picks the subclass again from the copied view, and IsObjectCreating is carried
        /// over, so a clone of an unsaved customer is also treated as unsaved.
        /// </summary>
        public override object Clone()
        {
            return Create(_windowManagerOwner, _login, (B2CCustomerView)_b2cCustomerView.Copy(), IsObjectCreating);
        }

        /// <summary>The wrapper that fits the view's contact type.</summary>
        internal static BasicB2CCustomer Create(IWindowManager windowManagerOwner, LoginView login, B2CCustomerView view, bool isObjectCreating)
        {
            // The order of checks matters: a group view becomes B2CCustomerGroup whatever its
            // ContactType, and only non-group views with ContactType B2BOne become B2BCustomer.
            if (view != null && view.IsGroup)
            {
                return new B2CCustomerGroup(windowManagerOwner, login, view, isObjectCreating);
            }
            if (view != null && view.ContactType == B2CCustomerContactTypeEnum.B2BOne)
            {
                return new B2BCustomer(windowManagerOwner, login, view, isObjectCreating);
            }
            // Every other case, a null view included, becomes B2CCustomer; its constructor then
            // supplies an empty view for null.
            return new B2CCustomer(windowManagerOwner, login, view, isObjectCreating);
        }

        public override void Save()
        {
            // The right is asked with a light ShortView (Id, InternalReference and ToString), not
            // with the full view that is later sent to UpdateObject.
            ValidationView rightValidation = B2CCustomerServiceManager.MyInstance.GetObjectRight(_login, BasicB2CCustomerToShortView(this), ObjectFunctionEnum.Update);
            ValidationView updateValidation = null;
            // A null validation is taken as permission; only a non-null result whose Value is
            // false stops the update.
            if (rightValidation == null || rightValidation.Value)
            {
                updateValidation = B2CCustomerServiceManager.MyInstance.UpdateObject(_login, _b2cCustomerView);
                if (updateValidation == null || updateValidation.Value)
                {
                    // Only a successful update clears IsObjectCreating and marks the object saved.
                    // A refused right or a failed update leaves both unchanged, so the object
                    // still needs a save.
                    IsObjectCreating = false;
                    SetSaved();
                }
            }
            // Both messages are shown after the work, the right's first. updateValidation stays
            // null when the right was refused.
            HelperClass.ShowValidationViewMessage(_windowManagerOwner, rightValidation);
            HelperClass.ShowValidationViewMessage(_windowManagerOwner, updateValidation);
        }

        public override void Delete()
        {
            ValidationView rightValidation = B2CCustomerServiceManager.MyInstance.GetObjectRight(_login, BasicB2CCustomerToShortView(this), ObjectFunctionEnum.Delete);
            // Unlike Save, the right's message is shown before the removal is attempted.
            HelperClass.ShowValidationViewMessage(_windowManagerOwner, rightValidation);
            ValidationView removeValidation = null;
            if (rightValidation == null || rightValidation.Value)
            {
                // The held view is sent as it is; the wrapper keeps its data after the removal.
                removeValidation = B2CCustomerServiceManager.MyInstance.RemoveObject(_login, _b2cCustomerView);
            }
            HelperClass.ShowValidationViewMessage(_windowManagerOwner, removeValidation);
        }

        public override void Retrieve()
        {
            // Reloads by the current Id. A null result is replaced by an empty view; the old data
            // is not kept.
            _b2cCustomerView = (B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(_login, this.Id);
            if (_b2cCustomerView == null)
                _b2cCustomerView = new B2CCustomerView();
        }

        /// <summary>
        /// Every setter comes here. Listeners get the property name first, then OnSaveRequired
        /// marks the object as needing a save, even when nothing listens to PropertyChanged.
        /// </summary>
        protected void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (this.PropertyChanged != null)
                this.PropertyChanged(this, e);

            OnSaveRequired(EventArgs.Empty);
        }

        /// <summary>
        /// Also supplies the StringRepresentation of the ShortView built by
        /// BasicB2CCustomerToShortView.
        /// </summary>
        public override string ToString()
        {
            return _b2cCustomerView.StringRepresentation;
        }

        /// <summary>
        /// Builds the light reference that the rights checks take: Id, InternalReference as
        /// ShortName, and ToString as the text. A null customer gives null.
        /// </summary>
        internal static ShortView BasicB2CCustomerToShortView(BasicB2CCustomer b2cCustomer)
        {
            if (b2cCustomer == null)
                return null;

            ShortView view = new ShortView();
            view.Id = b2cCustomer.Id;
            view.ShortName = b2cCustomer.InternalReference;
            view.StringRepresentation = b2cCustomer.ToString();
            return view;
        }

        /// <summary>A copy of the held view, so later edits to either do not affect the other.</summary>
        internal static B2CCustomerView BasicB2CCustomerToB2CCustomerView(BasicB2CCustomer b2cCustomer)
        {
            if (b2cCustomer == null)
                return null;

            // Reads the private field of the given instance, which a static member of the same
            // class may do.
            return (B2CCustomerView)b2cCustomer._b2cCustomerView.Copy();
        }
    }
}

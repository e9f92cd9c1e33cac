/*
 * Serves a customer object pad from the B2C customer service: ids become customer objects through
 * BasicB2CCustomer.Create, and new private, business or group customers are created after the
 * service grants the create right. Each property sheet it builds is kept in a list, and those
 * sheets are disposed along with the manager. The groups flag is handed to the base constructor
 * together with the service.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using ObjectPadWindowManager = Torvozo.Application.ObjectPadWindowManager;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Object pad of the B2C and B2B customers (groups apart).
    /// </summary>
    public class B2CCustomerObjectPadWindowManager : ObjectPadWindowManager
    {
        private readonly LoginView _login;
        private TypeDisplay[] _handledTypes;
        private List<PropertySheetControl> _createdPropertySheets;

        public B2CCustomerObjectPadWindowManager(LoginView login, bool groups)
            : base(login, B2CCustomerServiceManager.MyInstance, groups)
        {
            _login = login;
        }

        public override TypeDisplay[] HandledTypes
        {
            get
            {
                // Built on first read and reused; it offers the simple B2C and the B2B types,
                // without the group type.
                if (_handledTypes == null)
                {
                    _handledTypes = new TypeDisplay[] { HelperClass.B2CCustomerSimpleTypeDisplay, HelperClass.B2BCustomerTypeDisplay };
                }
                return _handledTypes;
            }
        }

        public override TypeDisplay MyTypeDisplay
        {
            get { return HelperClass.B2CCustomerPadTypeDisplay; }
        }

        public override IStorableObject GetObject(object id)
        {
            // A null or empty id gives no object, and so does a view that is not a
            // B2CCustomerView.
            if (id == null || string.IsNullOrEmpty(id.ToString()))
            {
                return null;
            }
            B2CCustomerView view = B2CCustomerServiceManager.MyInstance.GetFullView(_login, id.ToString()) as B2CCustomerView;
            return view == null ? null : BasicB2CCustomer.Create(this, _login, view, false);
        }

        public override IStorableObject AddNewObject(Type objectType)
        {
            ValidationView validation = B2CCustomerServiceManager.MyInstance.GetObjectPadRight(_login, ObjectPadFunctionEnum.Create);
            // A null answer from the service counts as allowed; only an explicit refusal shows its
            // message and creates nothing.
            if (validation != null && !validation.Value)
            {
                HelperClass.ShowValidationViewMessage(this, validation);
                return null;
            }
            B2CCustomerView view = null;
            // Example: the group type creates a group; B2BCustomer gets the B2BOne contact type;
            // every other type, B2CCustomer included, gets B2COne.
            if (objectType == typeof(B2CCustomerGroup))
            {
                view = B2CCustomerServiceManager.MyInstance.CreateNewB2CCustomerGroup(_login, null);
            }
            else
            {
                view = B2CCustomerServiceManager.MyInstance.CreateNewB2CCustomer(_login, objectType == typeof(B2BCustomer) ? B2CCustomerContactTypeEnum.B2BOne : B2CCustomerContactTypeEnum.B2COne);
            }
            return view == null ? null : BasicB2CCustomer.Create(this, _login, view, true);
        }

        public override PropertySheetControl GetPropertySheetControl(object id, out Size propertySheetSize)
        {
            // Every sheet gets the standard window size.
            propertySheetSize = PresentationLayerHelper.cStandardWindowSize;
            ShortView shortView = (id == null) ? null : B2CCustomerServiceManager.MyInstance.GetShortView(_login, id.ToString());
            // The fifth argument is true when more than one object passes the pad's current
            // filter.
            PropertySheetControl propertySheet = HelperClass.CreatePropertySheetB2CCustomer(this, _login, shortView, false, FilteredObjectsNumber > 1, false);
            if (propertySheet != null)
            {
                // Only sheets actually built are kept, in a list made on the first one.
                if (_createdPropertySheets == null)
                {
                    _createdPropertySheets = new List<PropertySheetControl>();
                }
                _createdPropertySheets.Add(propertySheet);
            }
            return propertySheet;
        }

        public override ObjectPadWindowManager GetObjectPadWindowManagerFromAttribute(ObjectPadAttributeTypeView objectPadAttribute)
        {
            return HelperClass.CreateObjectPadWindowManagerFromAttribute(_login, objectPadAttribute);
        }

        protected override void Dispose(bool disposing)
        {
            // Sheets are disposed only on an explicit dispose that has not already run; the base
            // dispose always follows.
            if (!Disposed && disposing && _createdPropertySheets != null)
            {
                foreach (PropertySheetControl propertySheet in _createdPropertySheets)
                {
                    propertySheet.Dispose();
                }
            }
            base.Dispose(disposing);
        }
    }
}

using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using System;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Class which represents a family customer window manager.
    /// </summary>
    public class FamilyPropertySheetWindowManager : Torvozo.Application.PropertySheetWindowManager
    {
        #region attributes
        /// <summary>
        /// Kept in its own field so Dispose can release the control this manager created.
        /// </summary>
        private PropertySheetFamily _propertySheetControl;

        #endregion

        #region constructors
        /// <summary>
        /// Constructor of the class
        /// </summary>
        /// <param name="login">the login view</param>
        public FamilyPropertySheetWindowManager(LoginView login, string familyId, bool forceReadOnly)
            : this(login, CRMServices.FamilyServiceManager.MyInstance.GetFullView(login, familyId) as CRMServices.FamilyView, forceReadOnly)
        {
        }

        /// <summary>
        /// Constructor of the class
        /// </summary>
        /// <param name="login">the login view</param>
        /// <param name="family">the family view</param>
        internal FamilyPropertySheetWindowManager(LoginView login, CRMServices.FamilyView family, bool forceReadOnly)
            : base(login, HelperClass.FamilySecondaryWindowManager)
        {

            // A null view, or one of another type from the public constructor, leaves the window
            // with no selection and no property sheet.
            if (family != null)
            {

                this.SelectedObjects = new IStorableObject[] { new Family(this, login, family) };

                // String.Empty is passed as the last argument, so the sheet is created without
                // that value.
                _propertySheetControl = HelperClass.CreatePropertySheetFamily(this, login, Family.FamilyViewToShortView(family), forceReadOnly, false, String.Empty);
                this.PropertySheetControl = _propertySheetControl;

            }
        }

        #endregion

        #region IDisposable Members
        /// <summary>
        /// Dispose the FamilyPropertySheetWindowManager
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

/*
 * Wraps one FamilyView for editing. Name and Comment ignore unchanged values; any other value is
 * written to the view, then listeners are notified and a save is requested. Persistence goes
 * through FamilyServiceManager.MyInstance: Save and Delete first ask for the object right with a
 * ShortView of the family, take a null answer as allowed, and show each validation to the owning
 * window manager. Clone asks the service for a duplicate and Retrieve reloads by Id; both fall
 * back to an empty FamilyView when the service returns null.
 */
using System;
using System.ComponentModel;
using Torvozo.CRMServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Wraps a FamilyView and exposes its fields for binding. Every change raises PropertyChanged
    /// and then OnSaveRequired.
    /// </summary>
    internal class Family : StorableObject, INotifyPropertyChanged
    {
        readonly LoginView _login;
        readonly IWindowManager _windowManagerOwner;
        /// <summary>
        /// Never null: the constructor, Clone and Retrieve each use an empty view in place of null.
        /// </summary>
        FamilyView _familyView;

        public Family(IWindowManager windowManagerOwner, LoginView login, FamilyView familyView)
        {
            _login = login;
            _windowManagerOwner = windowManagerOwner;
            _familyView = (familyView != null) ? familyView : new FamilyView();
        }

        public event PropertyChangedEventHandler PropertyChanged;

        public string Id
        {
            get { return _familyView.Id; }
        }

        public string Name
        {
            get { return _familyView.Name; }
            set
            {
                // String != compares by value, so setting the same name again raises nothing and
                // requests no save.
                if (value != this.Name)
                {
                    _familyView.Name = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Name"));
                }
            }
        }

        public string Comment
        {
            get { return _familyView.Comment; }
            set
            {
                if (value != this.Comment)
                {
                    _familyView.Comment = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Comment"));
                }
            }
        }

        public override object UniqueId
        {
            get { return this.Id; }
        }

        public override object Clone()
        {
            // The copy comes from the service's DuplicateObject, not from a local copy of the
            // view.
            FamilyView newFamily = (FamilyView)FamilyServiceManager.MyInstance.DuplicateObject(_login, _familyView);
            return new Family(_windowManagerOwner, _login, newFamily ?? new FamilyView());
        }

        public override void Save()
        {
            // The right is checked against a ShortView made from the view: its Id, Name and
            // ToString.
            ValidationView rightValidation = FamilyServiceManager.MyInstance.GetObjectRight(_login, FamilyViewToShortView(_familyView), ObjectFunctionEnum.Update);
            ValidationView updateValidation = null;
            if (rightValidation == null || rightValidation.Value)
            {
                updateValidation = FamilyServiceManager.MyInstance.UpdateObject(_login, _familyView);
            }
            // Both messages are shown after the work; updateValidation stays null when the right
            // was refused.
            HelperClass.ShowValidationViewMessage(_windowManagerOwner, rightValidation);
            HelperClass.ShowValidationViewMessage(_windowManagerOwner, updateValidation);
        }

        public override void Delete()
        {
            ValidationView rightValidation = FamilyServiceManager.MyInstance.GetObjectRight(_login, FamilyViewToShortView(_familyView), ObjectFunctionEnum.Delete);
            // The right's message comes first; the removal's message appears only when the removal
            // ran.
            HelperClass.ShowValidationViewMessage(_windowManagerOwner, rightValidation);
            if (rightValidation == null || rightValidation.Value)
            {
                HelperClass.ShowValidationViewMessage(_windowManagerOwner, FamilyServiceManager.MyInstance.RemoveObject(_login, _familyView));
            }
        }

        public override void Retrieve()
        {
            // A null result leaves an empty view in place of the old data.
            _familyView = (FamilyView)FamilyServiceManager.MyInstance.GetFullView(_login, this.Id) ?? new FamilyView();
        }

        protected void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (this.PropertyChanged != null)
                this.PropertyChanged(this, e);

            OnSaveRequired(EventArgs.Empty);
        }

        public override string ToString()
        {
            return _familyView.StringRepresentation;
        }

        /// <summary>
        /// Built from the view, not from the wrapper: ShortName is the family name and the text is
        /// the view's ToString. A null view gives null.
        /// </summary>
        internal static ShortView FamilyViewToShortView(FamilyView family)
        {
            if (family == null)
                return null;

            ShortView view = new ShortView();
            view.Id = family.Id;
            view.ShortName = family.Name;
            view.StringRepresentation = family.ToString();
            return view;
        }
    }
}

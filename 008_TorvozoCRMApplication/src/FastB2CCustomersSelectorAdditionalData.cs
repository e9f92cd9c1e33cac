/*
 * Turns a FastMembersSelectorControlManager into one step of an additional-data window, so a
 * window can ask it for an icon, title, control and validation state. CreateControl builds the
 * manager and wraps it in a ControlGenericSelector. It must run before ValidateValues can succeed,
 * because with no manager the step is never valid. ValidateValues copies the manager's four
 * customer lists into this object and reuses them until the manager raises OneValueChanged.
 * SaveDataOnFinishProcess then uses those lists to remove customers and unlink members from the
 * group, reporting every failure in one combined message.
 */
using Torvozo.CRMServices;
using Torvozo.Application;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Torvozo.CRMApplication
{
    #region FastB2CCustomersSelectorAdditionalData

    /// <summary>
    /// Class to manage the fast B2C customers of a group, iteratively in IAdditionalDataWindowManagers
    /// </summary>
    /// <remarks>
    /// It represents a way of inherit the funcionality
    /// </remarks>
    internal class FastB2CCustomersSelectorAdditionalData : Application.IAdditionalData, INotifyPropertyChanged, IDisposable
    {
        #region Attributes

        /// <summary>
        /// Stays null until CreateControl runs; until then IsMandatoryDataFilled and ValidateValues
        /// both return false.
        /// </summary>
        private FastMembersSelectorControlManager _createdControlManager = null;
        private Control _createdControl = null;
        private LoginView _login = null;
        private IWindowManager _windowManagerOwner = null;
        private B2CCustomerView _fastGroup = null;
        private int _newMembersQuantity = 0;
        private bool _isNewCreatedGroup = false;
        private bool _isInitialized = false;
        /// <summary>
        /// Cache flag: true means the four lists below match the manager's current state.
        /// CreateControl and ControlManager_OneValueChanged set it back to false.
        /// </summary>
        private bool _valuesValidated = false;
        /// <summary>
        /// Filled only by a successful ValidateValues and read by SaveDataOnFinishProcess; null
        /// whenever validation has not succeeded.
        /// </summary>
        private List<B2CCustomerView> _b2CCustomersToUnlink = null;
        private List<B2CCustomerView> _b2CCustomersToDelete = null;
        private TypeDisplay _typeDisplay = null;
        private List<B2CCustomerView> _finalPreviousLinkedFastB2cCustomers = null;
        private List<B2CCustomerView> _finalNewLinkedFastB2cCustomers = null;

        #endregion //Attributes

        #region Construction

        /// <summary>
        /// Builds a new intance of object
        /// </summary>
        public FastB2CCustomersSelectorAdditionalData(LoginView login, IWindowManager windowManagerOwner, B2CCustomerView fastGroup, int newMembersQuantity, bool isNewCreatedGroup)
        {
            //Save the login components
            _login = login;

            //Save the windowManagerOwner
            _windowManagerOwner = windowManagerOwner;

            //Save the passed parameters
            _fastGroup = fastGroup;
            _newMembersQuantity = newMembersQuantity;
            _isNewCreatedGroup = isNewCreatedGroup;

            //Get the type display
            _typeDisplay = HelperClass.B2CCustomerSimpleTypeDisplay;

            //Define the control with not created, to be created for a external manager
            Control = null;
            // Always true here, so any caller that checks this flag will show the step.
            ControlMustBeShow = true;

            //Define default parameters
            FirstPresentation = true;
            Modified = false;
            // Set last in the constructor; ControlManager_OneValueChanged ignores events while it
            // is still false.
            _isInitialized = true;
        }

        #endregion  //Construction

        #region Public Methods

        /// <summary>
        /// Gets the fast B2C customers that were already linked to the group
        /// </summary>
        public List<B2CCustomerView> PreviousLinkedFastB2CCustomers
        {
            get
            {
                // Reading the property may trigger the manager's validation. When the data is
                // invalid it returns null rather than a list from an earlier validation.
                if (!ValidateValues())
                {
                    return null;
                }
                return _finalPreviousLinkedFastB2cCustomers;
            }
            private set
            {
                _finalPreviousLinkedFastB2cCustomers = value;
            }
        }

        /// <summary>
        /// Gets the fast B2C customers newly linked to the group
        /// </summary>
        public List<B2CCustomerView> NewLinkedFastB2CCustomers
        {
            get
            {
                if (!ValidateValues())
                {
                    return null;
                }
                return _finalNewLinkedFastB2cCustomers;
            }
            private set
            {
                _finalNewLinkedFastB2cCustomers = value;
            }
        }

        /// <summary>
        /// Saves the selected data
        /// </summary>
        /// <returns>true = if  the process can be continue </returns>
        public bool SaveDataOnFinishProcess()
        {
            //Test validation
            if (!ValidateValues())
            {
                // When validation fails, nothing is deleted or unlinked.
                return false;
            }

            //Delete B2C customers
            if ((_b2CCustomersToDelete != null) && (_b2CCustomersToDelete.Count > 0))
            {
                // Stays null when every removal succeeds or returns null, so
                // ShowValidationViewMessage then receives null.
                ValidationView deleteValidationTotal = null;
                foreach (B2CCustomerView customerToDelete in _b2CCustomersToDelete)
                {
                    ValidationView deleteValidation = B2CCustomerServiceManager.MyInstance.RemoveObject(_login, customerToDelete);

                    if ((deleteValidation != null) && !deleteValidation.Value)
                    {
                        if (deleteValidationTotal == null)
                        {
                            deleteValidationTotal = new ValidationView(false);
                        }
                        if (!string.IsNullOrEmpty(deleteValidation.Message))
                        {
                            // Messages are joined with a newline: a first failure "A" gives "A",
                            // and a second failure "B" gives "A\nB". A failure with an empty
                            // message still creates the total with Value false, but adds no text
                            // to it.
                            deleteValidationTotal.Message = deleteValidationTotal.Message +
                                                           ((!string.IsNullOrEmpty(deleteValidationTotal.Message)) ? "\n" : null) +
                                                           deleteValidation.Message;
                        }
                    }
                }
                // Shown once, after every removal has been tried, rather than once per failure.
                HelperClass.ShowValidationViewMessage(_windowManagerOwner, deleteValidationTotal);
            }

            //Delete links
            if ((_b2CCustomersToUnlink != null) && (_b2CCustomersToUnlink.Count > 0))
            {
                ValidationView unlinkValidationTotal = null;

                // The parent view is built once from the group and reused for each child link to
                // remove.
                ShortView parentShortView = new ShortView();
                parentShortView.Id = _fastGroup.Id;
                parentShortView.ShortName = _fastGroup.InternalReference;
                parentShortView.StringRepresentation = _fastGroup.ToString();

                foreach (B2CCustomerView customerToUnlink in _b2CCustomersToUnlink)
                {
                    ShortView childShortView = new ShortView();
                    childShortView.Id = customerToUnlink.Id;
                    childShortView.ShortName = customerToUnlink.InternalReference;
                    childShortView.StringRepresentation = customerToUnlink.ToString();

                    // Unlinking runs after all deletions, each customer in its own service call.
                    ValidationView unlinkValidation = B2CCustomerLinkServiceManager.MyInstance.RemoveChildLink(_login, parentShortView, childShortView);

                    if ((unlinkValidation != null) && !unlinkValidation.Value)
                    {
                        if (unlinkValidationTotal == null)
                        {
                            unlinkValidationTotal = new ValidationView(false);
                        }
                        if (!string.IsNullOrEmpty(unlinkValidation.Message))
                        {
                            unlinkValidationTotal.Message = unlinkValidationTotal.Message +
                                                           ((!string.IsNullOrEmpty(unlinkValidationTotal.Message)) ? "\n" : null) +
                                                           unlinkValidation.Message;
                        }
                    }
                }
                HelperClass.ShowValidationViewMessage(_windowManagerOwner, unlinkValidationTotal);
            }
            // Returns true even when some deletions or unlinks failed; those failures reach the
            // user only through the messages shown above.
            return true;
        }

        #endregion //Public Methods

        #region IAdditionalData

        public Icon Icon
        {
            get
            {
                return _typeDisplay.Icon;
            }
        }

        public string Title
        {
            get
            {
                return _typeDisplay.PluralText;
            }
        }

        public string ControlHeader
        {
            get
            {
                return string.Empty;
            }
        }

        public Image DefinitionImage
        {
            get
            {
                return _typeDisplay.Image;
            }
        }

        public string DefinitionText
        {
            get
            {
                return _typeDisplay.GlossaryDefinition;
            }
        }

        public Control Control { get; protected set; }

        public bool ControlMustBeShow { get; protected set; }

        public bool FirstPresentation { get; set; }

        public bool Modified { get; set; }

        public bool IsMandatoryDataFilled
        {
            get
            {
                // Before CreateControl there is no manager, so mandatory data counts as unfilled.
                if (_createdControlManager == null)
                {
                    return false;
                }
                return _createdControlManager.IsMandatoryDataFilled;
            }
        }

        public void CreateControl()
        {
            // Does nothing if a control already exists or no group was given, so repeated calls
            // keep the same manager.
            if ((Control == null) && (_fastGroup != null))
            {
                //Create the control
                FirstPresentation = true;
                _createdControlManager = new FastMembersSelectorControlManager(_windowManagerOwner, _login, _fastGroup, _newMembersQuantity, _isNewCreatedGroup);
                _createdControlManager.OneValueChanged += ControlManager_OneValueChanged;

                //Set the control
                _createdControl = new ControlGenericSelector(_createdControlManager);
                Control = _createdControl;
                // A new manager makes any cached lists out of date.
                _valuesValidated = false;
            }
        }

        public bool ValidateValues()
        {
            if (!_valuesValidated)
            {
                // Clears the cached lists before validating again, so a failed validation leaves
                // them null instead of stale.
                PreviousLinkedFastB2CCustomers = null;
                NewLinkedFastB2CCustomers = null;
                _b2CCustomersToDelete = null;
                _b2CCustomersToUnlink = null;

                // The manager's own ValidateValues is called only when its mandatory data is
                // filled; otherwise the result stays false.
                if ((_createdControlManager != null) && _createdControlManager.IsMandatoryDataFilled)
                {
                    _valuesValidated = _createdControlManager.ValidateValues();
                    if (_valuesValidated)
                    {
                        PreviousLinkedFastB2CCustomers = _createdControlManager.PreviousLinkedFastB2CCustomers;
                        NewLinkedFastB2CCustomers = _createdControlManager.NewLinkedFastB2CCustomers;
                        _b2CCustomersToDelete = _createdControlManager.B2CCustomersToDelete;
                        _b2CCustomersToUnlink = _createdControlManager.B2CCustomersToUnlink;
                    }
                }
            }
            // Once true, later calls return the cached result without asking the manager again,
            // until a value change resets the flag.
            return _valuesValidated;
        }

        public event ValueChangedEventHandler ValueChanged;

        protected void OnValueChanged(ValueChangedEventArgs e)
        {
            // Raising the event after Dispose throws ObjectDisposedException.
            if (Disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }

            //Call to event
            if (ValueChanged != null)
            {
                ValueChanged(this, e);
            }
        }

        public virtual event PropertyChangedEventHandler PropertyChanged;

        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (Disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }

            // A null check only; with no subscribers nothing happens.
            if (PropertyChanged != null)
            {
                PropertyChanged(this, e);
            }
        }

        #endregion //IAdditionalData

        #region IDisposable

        #region Attributes

        private bool Disposed { get; set; }

        #endregion //Attributes

        public void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// Runs only once because of the Disposed flag; with disposing false it only sets the flag.
        /// </summary>
        protected void Dispose(bool disposing)
        {
            //Only dispose once
            if (!Disposed)
            {
                if (disposing)
                {
                    //Controls
                    if (_createdControl != null)
                    {
                        _createdControl.Dispose();
                    }
                    // Control refers to the same instance as _createdControl, which was disposed
                    // just above.
                    Control = null; //It will be deleted the above control, therefore hare there is only one reference to null it

                    // Remove Eventhandlers
                    if (_createdControlManager != null)
                    {
                        // Detached before disposing the manager, so it no longer refers back to
                        // this object.
                        _createdControlManager.OneValueChanged -= ControlManager_OneValueChanged;

                        //Destroy  if it isn't nulled. Allowed to destroy the event manager
                        _createdControlManager.Dispose();
                    }
                }

                // Mark dispose flag, thus avoid a second dispose
                Disposed = true;
            }
        }

        #endregion //IDisposable

        #region Events

        private void ControlManager_OneValueChanged(object sender, ValueChangedEventArgs e)
        {
            //Leave if it is don't initalized
            if (!_isInitialized)
            {
                // Returns early until the constructor has set _isInitialized.
                return;
            }

            //Set the validate values as false
            _valuesValidated = false;

            //Set that the user have changed something
            Modified = true;

            //Notify the change
            OnValueChanged(e);
        }

        #endregion  //Events
    }

    #endregion //FastB2CCustomersSelectorAdditionalData
}

using Torvozo.CRMServices;
using Torvozo.Application;
using Torvozo.Helpers;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Class to manage a process to create/edit  fast B2C customers (group and members) 
    /// </summary>
    public class FastB2CCustomersAdditionalDataWindowManager : PresentationLayer.AdditionalDataWindowManager
    {
        #region Definition

        /// <summary>
        /// None is the state when no step is current: every title getter returns null and
        /// EnabledActions returns no actions at all.
        /// </summary>
        private enum CurrentControlContext { None = 0, B2CCustomerGroup, B2CCustomers }

        private IWindowManager _windowManagerOwner = null;
        private LoginView _login = null;
        private FastGroupDisplayerAdditionalData _attributeFastGroup = null;
        private Application.IAdditionalData _currentAttribute = null;
        private CurrentControlContext _currentControlContext = CurrentControlContext.None;
        private bool _showTheWindow = false;

        #endregion //Definition

        #region Constructor

        public FastB2CCustomersAdditionalDataWindowManager(LoginView login, IWindowManager windowManagerOwner)
        {
            //Save the window manager owner :-)
            _windowManagerOwner = windowManagerOwner;

            //Save the login view service
            _login = login;

            //Check the use of touch screen components
            ValidationView touchScreenUserValidation = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            // Touch screen components are used when the right check returns no result, and
            // otherwise only when its value is true.
            UseTouchScreenExtension = ((touchScreenUserValidation == null) || touchScreenUserValidation.Value);

            //Set the default size
            Size = PresentationLayerHelper.cStandardWindowSize;

            //Create the control first
            _attributeFastGroup = new FastGroupDisplayerAdditionalData(_login, this);
            // The control is created before the group step becomes current, because
            // SetNewCurrentAttribute raises AdditionalDataControl and the window reads the step's
            // control right away.
            _attributeFastGroup.CreateControl();

            //Set the first control  to show
            _showTheWindow = SetNewCurrentAttribute(_attributeFastGroup, CurrentControlContext.B2CCustomerGroup);

            //Finalize the initialization of the page
            FinalizeInitialization();
        }

        #endregion //Constructor

        #region Public Methods

        /// <summary>
        /// Gets if there is a status to create/edit a fast group
        /// </summary>
        /// <remarks>
        /// Used from process which call to fast windows  :-)
        /// </remarks>
        /// <returns>true = there is a group to create/edit</returns>
        public bool ShowTheWindow()
        {
            // False when the group step could not be made current at construction. The context
            // then stays None and the window offers no actions.
            return _showTheWindow;
        }

        /// <summary>
        /// Gets the selected family id
        /// </summary>
        public string SelectedFamilyId { get; private set; }

        /// <summary>
        /// Gets the selected B2C customer id
        /// </summary>
        public string SelectedB2CCustomerId { get; private set; }

        #endregion //Public Methods

        #region IAdditionalDataWindowManager

        /// <summary>
        /// Gets the window title Icon
        /// </summary>
        public override Icon TitleIcon
        {
            get
            {
                // Every window property below returns null until a step has been made current.
                if (_currentAttribute == null)
                {
                    return null;
                }
                return _currentAttribute.Icon;
            }
        }

        /// <summary>
        /// Gets the window title text
        /// </summary>
        public override string TitleText
        {
            get
            {
                if (_currentAttribute == null)
                {
                    return null;
                }
                return _currentAttribute.Title;
            }
        }

        /// <summary>
        /// Gets the Window header
        /// </summary>
        public override string ControlHeader
        {
            get
            {
                if (_currentAttribute == null)
                {
                    return null;
                }
                return _currentAttribute.ControlHeader;
            }
        }

        /// <summary>
        /// Gets the main contro
        /// </summary>
        public override Control AdditionalDataControl
        {
            get
            {
                if (_currentAttribute == null)
                {
                    return null;
                }
                return _currentAttribute.Control;
            }
        }

        /// <summary>
        /// Gets the image used as definition
        /// </summary>
        public override Image DefinitionImage
        {
            get
            {
                if (_currentAttribute == null)
                {
                    return null;
                }
                return _currentAttribute.DefinitionImage;
            }
        }

        /// <summary>
        /// Gets the definition text
        /// </summary>
        public override string DefinitionText
        {
            get
            {
                if (_currentAttribute == null)
                {
                    return null;
                }
                return _currentAttribute.DefinitionText;
            }
        }

        /// <summary>
        /// Gets the enabled Actions to show
        /// </summary>
        public override PresentationLayer.EnabledActions4AdditionalDataWindowEnum EnabledActions
        {
            get
            {
                //Default Options (puts the help, skip, next, finish, previous and back in the menu)
                EnabledActions4AdditionalDataWindowEnum enabledActions = EnabledActions4AdditionalDataWindowEnum.Help |
                                                                         EnabledActions4AdditionalDataWindowEnum.Skip |
                                                                         EnabledActions4AdditionalDataWindowEnum.Next |
                                                                         EnabledActions4AdditionalDataWindowEnum.Finish |
                                                                         EnabledActions4AdditionalDataWindowEnum.Previous |
                                                                         EnabledActions4AdditionalDataWindowEnum.Back;

                //if there is no additional data setted  all options must to be unenabled but you must save the groupo and so on
                if ((_currentAttribute == null) || !_currentAttribute.IsMandatoryDataFilled)
                {
                    //Validate finish process
                    enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.Finish;  //-33
                }

                //Rest of checks
                switch (_currentControlContext)
                {
                    // The group step is the first step, so there is nothing to go back to.
                    case CurrentControlContext.B2CCustomerGroup:
                        enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.Previous; //-3
                        enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.Back; //-5
                        break;

                    // The members step is the last step, so only Finish or going back can leave
                    // it.
                    case CurrentControlContext.B2CCustomers:
                        enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.Next; //-2
                        break;

                    // Reached only when no step was set. Assigning None replaces the Finish check
                    // above as well.
                    default:
                        //Just on edit fast b2cCustomers group without linked items, into the show conditions
                        enabledActions = EnabledActions4AdditionalDataWindowEnum.None;
                        break;
                }

                // Example: on the members step with mandatory data still missing, both Next and
                // Finish are removed, leaving Help, Skip, Previous and Back.
                return enabledActions;
            }
        }

        #endregion  //IAdditionalDataWindowManager

        #region IDisposable

        /// <summary>
        /// Disposes the object
        /// </summary>
        /// <param name="disposing">Get if the object must to be disposed</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                //Dispose the current attribute
                if (_currentAttribute != null)
                {
                    if (_currentAttribute.Control != null)
                    {
                        _currentAttribute.Control.Dispose();
                    }
                    // Handlers are removed so that later events from the step no longer call back
                    // into this manager.
                    _currentAttribute.ValueChanged -= UpdateContextFromValueChanged;
                    _currentAttribute.PropertyChanged -= UpdateContextFromAttributeChanged;
                    _currentAttribute.Dispose();
                }

                //Dispose private variables
                if (_attributeFastGroup != null)
                {
                    _attributeFastGroup.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion //IDisposable

        #region INavigation

        public override void GoToNext(bool withSkip)
        {
            //Show that we are working
            Cursor = Cursors.WaitCursor;

            //Go to attribute values if it is possible
            if ((_currentAttribute != null) && _currentAttribute.ValidateValues())
            {
                switch (_currentControlContext)
                {
                    case CurrentControlContext.B2CCustomerGroup:
                        //Show the attributes control
                        IAdditionalData oldAttribute = _currentAttribute;
                        // When the members step is null or must not be shown, the window stays on
                        // the group step and the group step's flags are left as they were.
                        if (SetNewCurrentAttribute(_attributeFastGroup.NextAdditionalData, CurrentControlContext.B2CCustomers))
                        {
                            //I have to save in reverse change
                            oldAttribute.Modified = false;
                            oldAttribute.FirstPresentation = false;
                        }
                        break;
                }
            }

            //Show that the work is finished
            Cursor = Cursors.Default;
        }

        public override void GoToBack()
        {
            //Show that we are working
            Cursor = Cursors.WaitCursor;

            //Delete the first representation
            if (_currentAttribute != null)
            {
                // Cleared on whatever step is current, even when there is no earlier step to
                // return to.
                _currentAttribute.FirstPresentation = false;
            }

            switch (_currentControlContext)
            {
                case CurrentControlContext.B2CCustomers:
                    // Only the members step has an earlier step. On the group step, Back changes
                    // nothing else.
                    SetNewCurrentAttribute(_attributeFastGroup, CurrentControlContext.B2CCustomerGroup);
                    break;
            }

            //Show that the work is finished
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Nothing is saved and false is returned unless the current step validates.
        /// </summary>
        public override bool FinishProcess(bool withSkip)
        {
            bool finishOk = false;

            if ((_currentAttribute != null) && _currentAttribute.ValidateValues())
            {
                //Show that we are working
                Cursor = Cursors.WaitCursor;

                //Finish the process
                DialogResult = System.Windows.Forms.DialogResult.OK;
                // DialogResult is already OK here. The returned value then follows the save
                // result, and stays true when there is no group step.
                finishOk = true;

                //Save attributes
                if (_attributeFastGroup != null)
                {
                    finishOk = _attributeFastGroup.SaveDataOnFinishProcess();

                    //Get the family and B2Customer linked id
                    SelectedB2CCustomerId = null;
                    SelectedFamilyId = null;
                    // Both ids stay null unless a group was selected and a members step exists.
                    if (!string.IsNullOrEmpty(_attributeFastGroup.SelectedGroupId) && (_attributeFastGroup.NextAdditionalData != null))
                    {
                        bool familyFound = false;

                        //Check previous linked items
                        List<B2CCustomerView> familyMembers = _attributeFastGroup.NextAdditionalData.PreviousLinkedFastB2CCustomers;
                        // The members already linked are checked first. The new members are looked
                        // at only when none of the earlier ones is a client.
                        if ((familyMembers != null) && (familyMembers.Count > 0))
                        {
                            foreach (B2CCustomerView currentMember in familyMembers)
                            {
                                if (currentMember.ContactType == B2CCustomerContactTypeEnum.Client)
                                {
                                    familyFound = true;
                                    SelectedFamilyId = _attributeFastGroup.SelectedGroupId;
                                    SelectedB2CCustomerId = currentMember.Id;
                                    break;
                                }
                            }
                        }

                        //Check new linked items is not family who was founded
                        if (!familyFound)
                        {
                            familyMembers = _attributeFastGroup.NextAdditionalData.NewLinkedFastB2CCustomers;
                            if ((familyMembers != null) && (familyMembers.Count > 0))
                            {
                                foreach (B2CCustomerView currentMember in familyMembers)
                                {
                                    if (currentMember.ContactType == B2CCustomerContactTypeEnum.Client)
                                    {
                                        SelectedFamilyId = _attributeFastGroup.SelectedGroupId;
                                        SelectedB2CCustomerId = currentMember.Id;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }

                //Show that the work is finished
                Cursor = Cursors.Default;
            }
            return finishOk;
        }

        #endregion //INavigation

        #region Methods

        /// <summary>
        /// Shows a standard messagebox
        /// </summary>
        /// <param name="e">StandardMessageBoxESventsArgs</param>
        internal void ShowStandardMessageBox(StandardMessageBoxEventArgs e)
        {
            // A null argument is ignored, so no message box is shown.
            if (e != null)
            {
                base.ShowStandardMessageBox(e);
            }
        }

        /// <summary>
        /// Sets a new IAddiotionalData as the first data to with to read on a context
        /// </summary>
        /// <param name="newCurrentAttribute">New data</param>
        /// <param name="newContext">New context</param>
        /// <returns>true = if  currentControlContext es setted</returns>
        private bool SetNewCurrentAttribute(Application.IAdditionalData newCurrentAttribute, CurrentControlContext newContext)
        {
            // On false, nothing changes: the current step, its event handlers and the context all
            // stay as they were.
            bool attributeEnabled = false;

            //Check control booleans
            if ((newCurrentAttribute != null) && newCurrentAttribute.ControlMustBeShow)
            {
                //Set the values
                if (_currentAttribute != null)
                {
                    // The old step is unsubscribed first so that only the current step can refresh
                    // the window.
                    _currentAttribute.ValueChanged -= UpdateContextFromValueChanged;
                    _currentAttribute.PropertyChanged -= UpdateContextFromAttributeChanged;
                }
                _currentAttribute = newCurrentAttribute;
                _currentAttribute.ValueChanged += UpdateContextFromValueChanged;
                _currentAttribute.PropertyChanged += UpdateContextFromAttributeChanged;
                // The context is set before UpdateContext because EnabledActions reads it while
                // the notifications are raised.
                _currentControlContext = newContext;

                // The window is refreshed only when a new step has been set.
                UpdateContext();

                attributeEnabled = true;
            }
            return attributeEnabled;
        }

        /// <summary>
        /// Update the context to show the current definition properties
        /// </summary>
        private void UpdateContext()
        {
            OnPropertyChanged(new PropertyChangedEventArgs("TitleIcon"));
            OnPropertyChanged(new PropertyChangedEventArgs("TitleText"));
            OnPropertyChanged(new PropertyChangedEventArgs("ControlHeader"));
            OnPropertyChanged(new PropertyChangedEventArgs("AdditionalDataControl"));
            OnPropertyChanged(new PropertyChangedEventArgs("DefinitionImage"));
            OnPropertyChanged(new PropertyChangedEventArgs("DefinitionText"));
            OnPropertyChanged(new PropertyChangedEventArgs("EnabledActions"));
            OnPropertyChanged(new PropertyChangedEventArgs("ApplyToAll"));
        }

        private void UpdateContextFromValueChanged(object sender, PresentationLayer.ValueChangedEventArgs e)
        {
            // A value change can only alter IsMandatoryDataFilled, and so the Finish action, so
            // only EnabledActions is refreshed.
            OnPropertyChanged(new PropertyChangedEventArgs("EnabledActions"));
        }

        private void UpdateContextFromAttributeChanged(object sender, PropertyChangedEventArgs e)
        {
            UpdateContext();
        }

        /// <summary>
        /// Final initialization of the window
        /// </summary>
        private void FinalizeInitialization()
        {
            //Show attribute values if it is necesary
            if (_showTheWindow)
            {
                // When the window is not shown, no notifications are raised and every getter still
                // returns null.
                UpdateContext();
            }
        }

        #endregion  //Methods
    }
}

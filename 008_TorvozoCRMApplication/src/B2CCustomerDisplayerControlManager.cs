/*
 * Wraps a B2C customer in the generic attribute displayer, adding one optional extra attribute
 * type and, in fast group wizard mode, a search for existing customer groups. The constructor
 * builds the displayed attribute set through the static helpers. Validation then splits the edited
 * values into the customer's GenericAttributes and a separate extra attribute exposed by
 * AdditionalAttributeToSave. The _valuesValidated flag caches the validation result: a value
 * change after construction clears it, and both save properties revalidate on read and return null
 * while validation fails. Select runs the group search in a modal secondary window and records the
 * chosen group id in SelectedId.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Helpers;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using TorvoZo.Resources;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// This class can help you to manage a B2CCustomer with a little special things 
    /// </summary>
    internal class B2CCustomerDisplayerControlManager : GenericDisplayerControlManager
    {
        #region Private Members

        private const int _cLocalizationDomain = 8;
        /// <summary>
        /// Each member's ordinal is the text number looked up within the localization domain, so
        /// reordering or inserting members changes which text is shown; for example,
        /// CustomSelectionToolTipText is looked up as 3.
        /// </summary>
        private enum LocalizationEnum
        {
            SearchGroupNoResult,
            SearchGroupResultTitle,
            SearchGroupResultDefinition,
            CustomSelectionToolTipText
        }

        private readonly IWindowManager _windowManagerOwner;
        private readonly LoginView _login;
        private readonly AttributeTypeView _additionalAttributeToDisplay;
        /// <summary>
        /// Fast group wizard mode is the only mode in which selection is allowed and in which
        /// Select performs the group search.
        /// </summary>
        private readonly bool _isFastGroupWizardUsing;
        /// <summary>
        /// Set at the end of the constructor, so OnOneValueChanged ignores any change reported
        /// before construction has finished.
        /// </summary>
        private bool _isInitialized;
        /// <summary>
        /// Caches the last ValidateValues result; each value change after construction clears it,
        /// so the next read of a save property recomputes it.
        /// </summary>
        private bool _valuesValidated;
        private B2CCustomerView _finalB2cCustomerToSave;
        /// <summary>
        /// Value of the extra attribute type, moved out of the customer's attributes during
        /// validation; null when validation failed or the values held no entry for that type.
        /// </summary>
        private AttributeView _finalAdditionalAttributeToSave;
        /// <summary>
        /// Secondary window currently shown by Select, kept so the double-click handler can set its
        /// DialogResult; null whenever that window is not open.
        /// </summary>
        private SecondaryWindowManager _currentDisplayedWindowManagerForSelection;
        #endregion

        #region Constructor

        /// <summary>
        /// This constructor is used when we have a B2CCustomer and we have all the AttributeTypes already in the B2CCustomer
        /// </summary>
        /// <param name="windowManagerOwner"></param>
        /// <param name="login"></param>
        /// <param name="b2cCustomer"></param>
        public B2CCustomerDisplayerControlManager(IWindowManager windowManagerOwner, LoginView login, B2CCustomerView b2cCustomer)
            : this(windowManagerOwner, login, b2cCustomer, null, false, false)
        {
        }
        /// <summary>
        /// This constructor is used when an additional AttributeType must be displayed beside the B2CCustomer's AttributeTypes
        /// </summary>
        /// <param name="windowManagerOwner"></param>
        /// <param name="login"></param>
        /// <param name="b2cCustomer"></param>
        /// <param name="additionalAttributeToDisplay"></param>
        /// <param name="isFastGroupWizardUsing"></param>
        /// <param name="enabledSelection"></param>
        public B2CCustomerDisplayerControlManager(IWindowManager windowManagerOwner, LoginView login, B2CCustomerView b2cCustomer, AttributeTypeView additionalAttributeToDisplay, bool isFastGroupWizardUsing, bool enabledSelection)
            : base(windowManagerOwner, GetAttributes(b2cCustomer, additionalAttributeToDisplay), GetName(b2cCustomer), GetSourceId(b2cCustomer))
        {
            _windowManagerOwner = windowManagerOwner;
            _login = login;
            _finalB2cCustomerToSave = b2cCustomer;
            _additionalAttributeToDisplay = additionalAttributeToDisplay;
            _isFastGroupWizardUsing = isFastGroupWizardUsing;
            // Selection is offered only in fast group wizard mode, and it is enabled there only
            // when the caller asks for it; a successful ValidateValues switches it off again.
            AllowSelection = _isFastGroupWizardUsing;
            EnabledSelection = _isFastGroupWizardUsing && enabledSelection;
            // The custom tooltip is only needed when selection is offered, so it stays null
            // outside wizard mode.
            CustomSelectionToolTipText = _isFastGroupWizardUsing ? FindMessage(LocalizationEnum.CustomSelectionToolTipText) : null;

            // From here on, value changes invalidate the cached validation.
            _isInitialized = true;
            _valuesValidated = false;
        }        
        #endregion

        #region Methods

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }
        #endregion

        #region Properties

        public B2CCustomerView B2CCustomerToSave
        {
            get
            {
                // Revalidates when a value has changed since the last successful validation, so a
                // stale or failed state yields null rather than the customer object.
                if (!ValidateValues())
                {
                    return null;
                }
                return _finalB2cCustomerToSave;
            }
            private set { _finalB2cCustomerToSave = value; }
        }

        /// <summary>
        /// We need to specify a property for additionalAttribute because this must be input in the received "attributeToRemove"
        /// </summary>
        public AttributeView AdditionalAttributeToSave
        {
            get
            {
                // Uses the same gate as B2CCustomerToSave; a valid result can still be null when
                // the extra attribute type was not displayed or has no value.
                if (!ValidateValues())
                {
                    return null;
                }
                return _finalAdditionalAttributeToSave;
            }
            private set { _finalAdditionalAttributeToSave = value; }
        }

        /// <summary>
        /// Reset to null at the start of each Select and set only when the selection window ends
        /// with OK on a list item.
        /// </summary>
        public String SelectedId { get; private set; }
        #endregion

        #region Overridden Methods

        protected override void OnOneValueChanged(ValueChangedEventArgs e)
        {
            // Changes raised before the constructor body finishes leave _valuesValidated untouched
            // and are not passed to the base.
            if (!_isInitialized)
            {
                return;
            }
            _valuesValidated = false;
            base.OnOneValueChanged(e);
        }

        /// <summary>
        /// Validate !!!
        /// </summary>
        /// <returns></returns>
        public override bool ValidateValues()
        {
            // The work is skipped while the cached result still stands, so repeated reads of the
            // save properties do not rebuild the attributes.
            if (!_valuesValidated)
            {
                // Previous output is cleared first, so a failed validation never leaves earlier
                // attribute values on the customer or in the extra attribute.
                if (_finalB2cCustomerToSave != null)
                {
                    _finalB2cCustomerToSave.GenericAttributes = null;
                }
                _finalAdditionalAttributeToSave = null;
                // When mandatory data is missing, the base validation is not run and the result
                // stays false.
                if (IsMandatoryDataFilled)
                {
                    _valuesValidated = base.ValidateValues();
                    if (_valuesValidated && _finalB2cCustomerToSave != null)
                    {
                        var toSave = GetAttributeViews();
                        // The extra attribute's value is moved out of the dictionary so the
                        // customer receives only its own attribute types. For example, with values
                        // for customer types A and B and extra type X, X goes to
                        // AdditionalAttributeToSave and GenericAttributes receives A and B.
                        if (_additionalAttributeToDisplay != null && !string.IsNullOrEmpty(_additionalAttributeToDisplay.Id) && toSave != null && toSave.ContainsKey(_additionalAttributeToDisplay.Id))
                        {
                            _finalAdditionalAttributeToSave = toSave[_additionalAttributeToDisplay.Id];
                            toSave.Remove(_additionalAttributeToDisplay.Id);
                        }
                        _finalB2cCustomerToSave.GenericAttributes = toSave;
                        // Once the values are validated and stored on the customer, group
                        // selection is switched off.
                        EnabledSelection = false;
                    }
                }
            }
            return _valuesValidated;
        }

        public override void Select()
        {
            // Cleared first, so a cancelled or empty search leaves no id from a previous run.
            SelectedId = null;
            if (_isFastGroupWizardUsing)
            {
                // The wait cursor covers both the service search and the modal window, and the
                // previous cursor is restored after both.
                var oldCursor = _windowManagerOwner.Cursor;
                _windowManagerOwner.Cursor = Cursors.WaitCursor;
                var searchAttributes = GetAttributeViews();
                // The search uses only the customer's own attribute values; the extra attribute
                // type is left out of the criteria.
                if (_additionalAttributeToDisplay != null && !string.IsNullOrEmpty(_additionalAttributeToDisplay.Id) && searchAttributes != null && searchAttributes.ContainsKey(_additionalAttributeToDisplay.Id))
                {
                    searchAttributes.Remove(_additionalAttributeToDisplay.Id);
                }

                var groups = B2CCustomerServiceManager.MyInstance.GetB2CCustomerGroups(_login, searchAttributes);

                // With no groups found, an information message is shown and SelectedId stays null,
                // so no selection is reported.
                if (groups == null || groups.Length == 0)
                {
                    Torvozo.Application.HelperClass.ShowInformationMessageBox(_windowManagerOwner, FindMessage(LocalizationEnum.SearchGroupNoResult), string.Empty);
                }
                else
                {
                    // A fresh GUID is the id of a throwaway read-only list attribute type that
                    // offers every returned group, with the first group preselected.
                    var attributeSelectedGroupTypeId = Guid.NewGuid();
                    using (var listManager = Torvozo.Application.HelperClass.GetListAttributeTypeViewControlManager(new ListAttributeTypeView(attributeSelectedGroupTypeId.ToString(), null, groups[0], AttributeValueRestrictionsEnum.ReadOnlyUser, groups, false, false, null)))
                    {
                        using (var selectedGroupControl = new ControlListData(listManager))
                        {
                            using (var secondaryWindowManagerSelectionForService = new SecondaryWindowManager(ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Family"), FindMessage(LocalizationEnum.SearchGroupResultTitle), string.Empty, ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Family", 32, 32), FindMessage(LocalizationEnum.SearchGroupResultDefinition)))
                            {
                                secondaryWindowManagerSelectionForService.Size = PresentationLayerHelper.cSecondaryWindowBigSize;
                                // The handler and the window reference are set before the window
                                // is shown, so double-clicking a group sets DialogResult to OK;
                                // both are undone after the window returns.
                                selectedGroupControl.SelectByDoubleClick += control_SelectByDoubleClick;
                                _currentDisplayedWindowManagerForSelection = secondaryWindowManagerSelectionForService;
                                PresentationLayerHelper.ShowSecondaryWindow(_windowManagerOwner, new SecondaryWindowEventArgs(secondaryWindowManagerSelectionForService, selectedGroupControl));
                                // An id is taken only when the window ends with OK and the list
                                // value is a ListItem.
                                if (secondaryWindowManagerSelectionForService.DialogResult == DialogResult.OK && listManager.Value != null && listManager.Value is ListItem)
                                {
                                    SelectedId = ((ListItem)listManager.Value).Id;
                                }
                                selectedGroupControl.SelectByDoubleClick -= control_SelectByDoubleClick;
                                _currentDisplayedWindowManagerForSelection = null;
                                // The icon and bitmap fetched for this window are disposed here,
                                // once the window has returned.
                                if (secondaryWindowManagerSelectionForService.TitleIcon != null)
                                {
                                    secondaryWindowManagerSelectionForService.TitleIcon.Dispose();
                                }
                                if (secondaryWindowManagerSelectionForService.DefinitionImage != null)
                                {
                                    secondaryWindowManagerSelectionForService.DefinitionImage.Dispose();
                                }
                            }
                        }
                    }
                }
                _windowManagerOwner.Cursor = oldCursor;
                // Completion is reported only when a group was actually chosen.
                if (!string.IsNullOrEmpty(SelectedId))
                {
                    OnSelectionDone(EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// A double-click in the group list accepts the choice by setting the open window's
        /// DialogResult to OK; when no window is open, the reference is null and the click is
        /// ignored.
        /// </summary>
        void control_SelectByDoubleClick(object sender, EventArgs e)
        {
            if (_currentDisplayedWindowManagerForSelection != null)
            {
                _currentDisplayedWindowManagerForSelection.DialogResult = DialogResult.OK;
            }
        }
        #endregion

        #region Static Methods

        /// <summary>
        /// Returns a copy of the customer's attribute types, plus the extra type when its id is
        /// non-empty and not already present. Returns null when the customer is null or has no
        /// types, even if an extra type is given. Example: types {A, B} with extra X give {A, B,
        /// X}; with extra A, the customer's own A entry is kept.
        /// </summary>
        private static Dictionary<string, AttributeTypeView> GetAttributes(B2CCustomerView fastB2cCustomer, AttributeTypeView additionalAttributeToDisplay)
        {
            Dictionary<string, AttributeTypeView> attributes = null;
            if (fastB2cCustomer != null && fastB2cCustomer.GenericAttributeTypes != null && fastB2cCustomer.GenericAttributeTypes.Count > 0)
            {
                // The copy keeps the customer's own dictionary unchanged when the extra type is
                // added.
                attributes = new Dictionary<string, AttributeTypeView>(fastB2cCustomer.GenericAttributeTypes);
                if (additionalAttributeToDisplay != null && !string.IsNullOrEmpty(additionalAttributeToDisplay.Id) && !fastB2cCustomer.GenericAttributeTypes.ContainsKey(additionalAttributeToDisplay.Id))
                {
                    attributes[additionalAttributeToDisplay.Id] = additionalAttributeToDisplay;
                }
                return attributes;
            }
            return null;
        }
        /// <summary>
        /// This and GetSourceId run inside the base constructor call, before any constructor
        /// statement, so they check for a null customer themselves.
        /// </summary>
        private static string GetName(B2CCustomerView fastB2cCustomer)
        {
            if (fastB2cCustomer == null)
            {
                return null;
            }
            return fastB2cCustomer.StringRepresentation;
        }
        private static string GetSourceId(B2CCustomerView fastB2cCustomer)
        {
            if (fastB2cCustomer == null)
            {
                return null;
            }
            return fastB2cCustomer.Id;
        }
        #endregion
    }
}

/*
 * Drives one wizard page through a B2CCustomerDisplayerControlManager, built on a group template
 * from the service plus an extra attribute for the number of members. CreateControl must run
 * first; until it does, ValidateValues returns false. A validation does its work once and then
 * returns true at once; any value change clears that state, so the next call redoes it.
 * SaveDataOnFinishProcess updates each member listed by the following step, links it to
 * SelectedGroupId where the link right allows, and then hands over to that step's own finish.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.CRMServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// First step of the fast group wizard: the group's attributes and the number of new members.
    /// The user may select an existing group with the same attributes; otherwise a new group is
    /// made. The next step (NextAdditionalData) then shows the members.
    /// </summary>
    internal class FastGroupDisplayerAdditionalData : Application.IAdditionalData
    {
        /// <summary>
        /// Domain passed to LocalizedText for every text of this page.
        /// </summary>
        private const int _cLocalizationDomain = 32;

        /// <summary>
        /// The member values, starting at 0 with Title, are cast to int as the message numbers, so
        /// reordering them changes which text is shown.
        /// </summary>
        private enum LocalizationEnum
        {
            Title,
            ControlHeader,
            DefinitionText,
            MembersQuantity,
        }

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        /// <summary>
        /// Id of the extra attribute that holds the number of members asked for.
        /// </summary>
        private const string _cMembersQuantityId = "MembersQuantity";

        private readonly LoginView _login;
        private readonly IWindowManager _windowManagerOwner;
        private readonly TypeDisplay _typeDisplay = HelperClass.B2CCustomerGroupTypeDisplay;
        private B2CCustomerDisplayerControlManager _controlManager;
        private B2CCustomerView _group;
        /// <summary>
        /// Set by a successful ValidateValues and cleared by any value change; while it is set,
        /// ValidateValues skips the work and returns true.
        /// </summary>
        private bool _valuesValidated;

        public FastGroupDisplayerAdditionalData(LoginView login, IWindowManager windowManagerOwner)
        {
            _login = login;
            _windowManagerOwner = windowManagerOwner;
            ControlMustBeShow = true;
            FirstPresentation = true;
        }

        public event ValueChangedEventHandler ValueChanged;
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>The group chosen or made, once the step is validated.</summary>
        public string SelectedGroupId { get; private set; }

        /// <summary>The members step, once the step is validated.</summary>
        public FastB2CCustomersSelectorAdditionalData NextAdditionalData { get; private set; }

        public Icon Icon
        {
            get { return _typeDisplay.Icon; }
        }

        public string Title
        {
            get { return FindMessage(LocalizationEnum.Title); }
        }

        public string ControlHeader
        {
            get { return FindMessage(LocalizationEnum.ControlHeader); }
        }

        public Image DefinitionImage
        {
            get { return _typeDisplay.Image; }
        }

        public string DefinitionText
        {
            get { return FindMessage(LocalizationEnum.DefinitionText); }
        }

        public Control Control { get; private set; }
        public bool ControlMustBeShow { get; private set; }
        public bool FirstPresentation { get; set; }
        public bool Modified { get; set; }

        public bool IsMandatoryDataFilled
        {
            // False until CreateControl has built the control manager.
            get { return _controlManager != null && _controlManager.IsMandatoryDataFilled; }
        }

        public void CreateControl()
        {
            // Runs once: a second call keeps the existing template, manager and control.
            if (Control == null)
            {
                _group = B2CCustomerServiceManager.MyInstance.GetFastGroupTemplate(_login);
                // The member count is a string attribute with "1" as its default text, parsed to
                // an int in ValidateValues.
                AttributeTypeView membersQuantity = new StringAttributeTypeView(_cMembersQuantityId, FindMessage(LocalizationEnum.MembersQuantity), "1");
                _controlManager = new B2CCustomerDisplayerControlManager(_windowManagerOwner, _login, _group, membersQuantity, true, true);
                _controlManager.OneValueChanged += ControlManager_OneValueChanged;
                Control = new ControlGenericDisplayer(_controlManager);
            }
        }

        /// <summary>Checks the attributes, then takes the selected group or makes a new one and
        /// prepares the members step with the number of new members asked for.</summary>
        public bool ValidateValues()
        {
            if (!_valuesValidated && _controlManager != null && _controlManager.ValidateValues())
            {
                // Stays 0 when the attribute is missing, null or not an integer, since TryParse
                // gives 0 on failure: "3" gives 3, "three" gives 0.
                int membersQuantity = 0;
                AttributeView quantity = _controlManager.AdditionalAttributeToSave;
                if (quantity != null && quantity.Value != null)
                {
                    int.TryParse(quantity.Value.ToString(), out membersQuantity);
                }
                // No selected id in the manager means no existing group was picked, so a new one
                // is made.
                bool isNewCreatedGroup = string.IsNullOrEmpty(_controlManager.SelectedId);
                B2CCustomerView group;
                if (isNewCreatedGroup)
                {
                    group = B2CCustomerServiceManager.MyInstance.CreateNewB2CCustomerGroup(_login, null);
                    // A null new group is reported with the create right's message, and the step
                    // stays unvalidated.
                    if (group == null)
                    {
                        HelperClass.ShowValidationViewMessage(_windowManagerOwner, B2CCustomerServiceManager.MyInstance.GetObjectPadRight(_login, ObjectPadFunctionEnum.Create));
                        return false;
                    }
                    // The template's attribute types and the entered attributes are put on the new
                    // group, which is stored and then read back in full by its Id.
                    group.GenericAttributeTypes = _group.GenericAttributeTypes;
                    group.GenericAttributes = _controlManager.B2CCustomerToSave.GenericAttributes;
                    HelperClass.ShowValidationViewMessage(_windowManagerOwner, B2CCustomerServiceManager.MyInstance.UpdateObject(_login, group));
                    group = (B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(_login, group.Id);
                }
                else
                {
                    // An existing group is loaded as it is; the attributes entered on this page
                    // are not written to it.
                    group = B2CCustomerServiceManager.MyInstance.GetFastB2CCustomer(_login, _controlManager.SelectedId);
                }
                SelectedGroupId = group.Id;
                // A members step left from an earlier validation is disposed before the new one
                // replaces it.
                if (NextAdditionalData != null)
                {
                    NextAdditionalData.Dispose();
                }
                // The members step gets the group, the parsed count and whether the group is new.
                NextAdditionalData = new FastB2CCustomersSelectorAdditionalData(_login, _windowManagerOwner, group, membersQuantity, isNewCreatedGroup);
                NextAdditionalData.CreateControl();
                _valuesValidated = true;
            }
            return _valuesValidated;
        }

        /// <summary>Stores the members' attributes, then lets the members step delete and unlink.</summary>
        public bool SaveDataOnFinishProcess()
        {
            // Without a members step, finishing only validates this page, which builds that step
            // but saves no members.
            if (NextAdditionalData == null)
            {
                return ValidateValues();
            }
            if (!NextAdditionalData.ValidateValues())
            {
                return false;
            }
            List<B2CCustomerView> members = new List<B2CCustomerView>();
            // Members linked before and new members are handled alike, each list treated as empty
            // when null.
            members.AddRange(NextAdditionalData.PreviousLinkedFastB2CCustomers ?? new List<B2CCustomerView>());
            members.AddRange(NextAdditionalData.NewLinkedFastB2CCustomers ?? new List<B2CCustomerView>());
            foreach (B2CCustomerView member in members)
            {
                // Each member is updated and its message shown, whether or not the link right
                // below is granted.
                HelperClass.ShowValidationViewMessage(_windowManagerOwner, B2CCustomerServiceManager.MyInstance.UpdateObject(_login, member));
                // Both short views are fetched again for every member, the group's included.
                ShortView groupView = B2CCustomerServiceManager.MyInstance.GetShortView(_login, SelectedGroupId);
                ShortView memberView = B2CCustomerServiceManager.MyInstance.GetShortView(_login, member.Id);
                if (B2CCustomerLinkServiceManager.MyInstance.GetLinkRight(_login, groupView, memberView, B2CCustomerLinksFunctionEnum.AddLink).Value)
                {
                    B2CCustomerLinkServiceManager.MyInstance.AddChildLink(_login, groupView, memberView);
                }
            }
            // The members step's own result becomes the result of the whole finish.
            return NextAdditionalData.SaveDataOnFinishProcess();
        }

        private void ControlManager_OneValueChanged(object sender, ValueChangedEventArgs e)
        {
            // Any edit undoes the earlier validation, so the group and the members step are
            // rebuilt on the next ValidateValues.
            _valuesValidated = false;
            Modified = true;
            if (ValueChanged != null)
            {
                ValueChanged(this, e);
            }
        }

        public void Dispose()
        {
            if (_controlManager != null)
            {
                // The handler is detached before the manager is disposed.
                _controlManager.OneValueChanged -= ControlManager_OneValueChanged;
                _controlManager.Dispose();
            }
            if (NextAdditionalData != null)
            {
                NextAdditionalData.Dispose();
            }
            if (PropertyChanged != null)
            {
                // Drops every PropertyChanged subscriber; ValueChanged subscribers are kept.
                PropertyChanged = null;
            }
        }
    }
}

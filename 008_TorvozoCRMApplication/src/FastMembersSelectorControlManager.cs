/*
 * Manages a selector of quick-entry B2C customer members for a group, keeping one displayer per
 * member and tracking which members to link, unlink or delete. The static helper runs while the
 * base constructor's arguments are evaluated: it loads the group's existing children, creates any
 * requested new members and builds displayers. It parks all three results in static fields, which
 * the constructor body copies into instance maps and then clears. Later, AddNewControlManagers and
 * DeleteControlManager edit those maps and the displayer list, and each raises a change that
 * clears the validation cache. ValidateValues then rebuilds the four public result lists, which
 * the properties return only while validation passes.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using TorvoZo.Windows.Forms;

using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Application;
using Torvozo.Services;
using Torvozo.CRMServices;

namespace Torvozo.CRMApplication
{
    internal class FastMembersSelectorControlManager : Torvozo.Application.GenericSelectorControlManager
    {
        #region Constants, Types
        /// <summary>
        /// Indices of the messages that FindMessage looks up within the localization domain below;
        /// the numeric values are the lookup keys, so changing one changes which text is fetched.
        /// </summary>
        private enum LocalizationEnum
        {
            DefaultGroupText = 0,
            DeleteLinkAndConfirmDeleteB2CCustomer = 1,
            CustomAddWithSearchToolTipText = 2,
            CustomAddFastToolTipText = 3,
            CustomDeleteToolTipText = 4,
        }
        private const Int32 _cLocalizationDomain = 7;
        #endregion Constants, Types

        #region Fields
        private IWindowManager _windowManagerOwner;

        private LoginView _login;
        private B2CCustomerView _ownerGroup;

        private Boolean _isInitialized = false;
        private Boolean _valuesValidated = false;

        /// <summary>
        /// Pending changes, keyed by customer Id. Adding a customer puts it in the link map and
        /// takes it out of the other two; deleting moves it from the link map to the unlink or
        /// delete map, depending on the user's answer.
        /// </summary>
        private Dictionary<String, B2CCustomerView> _b2cCustomersToLink;
        private Dictionary<String, B2CCustomerView> _b2cCustomersToUnlink;
        private Dictionary<String, B2CCustomerView> _b2cCustomersToDelete;

        /// <summary>
        /// The created map holds members created in this session, and the existing map holds loaded
        /// or searched-in members still in use. The previous-links map is the set loaded at
        /// construction and is written only in the constructor; ValidateValues uses it to split
        /// previous links from new ones.
        /// </summary>
        private Dictionary<String, B2CCustomerView> _createdB2cCustomers;
        private Dictionary<String, B2CCustomerView> _existingB2cCustomers;
        private Dictionary<String, B2CCustomerView> _previousLinkedB2cCustomers;

        /// <summary>
        /// Results of the last ValidateValues run, exposed through the properties; each is null
        /// when its set is empty or when validation failed.
        /// </summary>
        private List<B2CCustomerView> _finalPreviousLinkedFastB2cCustomers;
        private List<B2CCustomerView> _finalNewLinkedFastB2cCustomers;
        private List<B2CCustomerView> _finalB2cCustomersToUnlink;
        private List<B2CCustomerView> _finalB2cCustomersToDelete;

        /// <summary>
        /// Displayers this instance holds and disposes; ControlManagers is rebuilt from this list
        /// every time the list changes.
        /// </summary>
        private List<B2CCustomerDisplayerControlManager> _createdDisplayerControlManagers = new List<B2CCustomerDisplayerControlManager>();

        /// <summary>
        /// Hand-off from the static CreateControlManagers to the constructor body, needed because
        /// the helper runs before the instance exists. The constructor clears each one after
        /// reading it, so they hold data only between those two steps.
        /// </summary>
        private static List<B2CCustomerView> _staticExistingMembers = null;
        private static List<B2CCustomerView> _staticNewMembers = null;
        private static List<B2CCustomerDisplayerControlManager> _staticCreatedControlManagers = null;

        #endregion Fields
        #region Constructors
        /// <summary>
        /// The base receives the displayers built by CreateControlManagers, or null when none was
        /// built.
        /// </summary>
        public FastMembersSelectorControlManager(IWindowManager windowManagerOwner, LoginView login, B2CCustomerView ownerGroup
                                                , Int32 newMembersQuantity, Boolean isNewCreatedGroup)
            : base(windowManagerOwner, CreateControlManagers(windowManagerOwner, login, ownerGroup, newMembersQuantity, isNewCreatedGroup)
                                     , FindMessage(LocalizationEnum.DefaultGroupText))
        {
            _windowManagerOwner = windowManagerOwner;

            _login = login;
            _ownerGroup = ownerGroup;

            _b2cCustomersToLink = new Dictionary<String, B2CCustomerView>();
            _b2cCustomersToUnlink = new Dictionary<String, B2CCustomerView>();
            _b2cCustomersToDelete = new Dictionary<String, B2CCustomerView>();

            _createdB2cCustomers = new Dictionary<String, B2CCustomerView>();
            _existingB2cCustomers = new Dictionary<String, B2CCustomerView>();
            _previousLinkedB2cCustomers = new Dictionary<string, B2CCustomerView>();

            // Loaded members start out as already linked and form the previous-links snapshot;
            // every loaded member is added here, including any without generic attribute types,
            // which got no displayer.
            if ((_staticExistingMembers != null) && (_staticExistingMembers.Count > 0))
            {
                foreach (B2CCustomerView b2cCustomer in _staticExistingMembers)
                {
                    _b2cCustomersToLink[b2cCustomer.Id] = b2cCustomer;
                    _existingB2cCustomers[b2cCustomer.Id] = b2cCustomer;
                    _previousLinkedB2cCustomers[b2cCustomer.Id] = b2cCustomer;
                }
            }
            _staticExistingMembers = null;
            // Newly created members are marked to link but not recorded as previously linked, so
            // ValidateValues reports them as new links.
            if ((_staticNewMembers != null) && (_staticNewMembers.Count > 0))
            {
                foreach (B2CCustomerView b2cCustomer in _staticNewMembers)
                {
                    _b2cCustomersToLink[b2cCustomer.Id] = b2cCustomer;
                    _createdB2cCustomers[b2cCustomer.Id] = b2cCustomer;
                }
            }
            _staticNewMembers = null;
            if ((_staticCreatedControlManagers != null) && (_staticCreatedControlManagers.Count > 0))
            {
                _createdDisplayerControlManagers.AddRange(_staticCreatedControlManagers);
            }
            _staticCreatedControlManagers = null;

            List<IGenericDisplayerControlManager> genericControlCollection = new List<IGenericDisplayerControlManager>();
            if (_createdDisplayerControlManagers.Count > 0)
            {
                foreach (B2CCustomerDisplayerControlManager dCM in _createdDisplayerControlManagers)
                {
                    genericControlCollection.Add(dCM);
                }
            }
            // Rebuilds the base list from the same displayers, now that the instance list holds
            // them.
            ControlManagers = genericControlCollection;

            AllowManagement = true;

            CustomAddWithSearchToolTipText = FindMessage(LocalizationEnum.CustomAddWithSearchToolTipText);
            CustomAddFastToolTipText = FindMessage(LocalizationEnum.CustomAddFastToolTipText);
            CustomDeleteToolTipText = FindMessage(LocalizationEnum.CustomDeleteToolTipText);

            // Set last, so any change events raised by the property sets above are ignored by
            // OnOneValueChanged.
            _isInitialized = true;
            _valuesValidated = false;
        }
        #endregion Constructors
        #region Properties
        /// <summary>
        /// Like the three properties below, the getter runs ValidateValues first, so reading it may
        /// recompute all four lists; it returns null when validation fails.
        /// </summary>
        public List<B2CCustomerView> PreviousLinkedFastB2CCustomers
        {
            get
            {
                return (ValidateValues()) ? _finalPreviousLinkedFastB2cCustomers : null;
            }
            private set
            {
                _finalPreviousLinkedFastB2cCustomers = value;
            }
        }
        public List<B2CCustomerView> NewLinkedFastB2CCustomers
        {
            get
            {
                return (ValidateValues()) ? _finalNewLinkedFastB2cCustomers : null;
            }
            private set
            {
                _finalNewLinkedFastB2cCustomers = value;
            }
        }
        public List<B2CCustomerView> B2CCustomersToUnlink
        {
            get
            {
                return (ValidateValues()) ? _finalB2cCustomersToUnlink : null;
            }
            private set
            {
                _finalB2cCustomersToUnlink = value;
            }
        }
        public List<B2CCustomerView> B2CCustomersToDelete
        {
            get
            {
                return (ValidateValues()) ? _finalB2cCustomersToDelete : null;
            }
            private set
            {
                _finalB2cCustomersToDelete = value;
            }
        }
        #endregion Properties

        #region Helpers

        /// <summary>
        /// Static so it can be called inside the base constructor call, before the instance exists.
        /// </summary>
        static private String FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (Int32)localizationNumber);
        }

        /// <summary>
        /// Runs while the base constructor's arguments are evaluated, so it cannot use instance
        /// fields and passes its side results through the static fields. Existing children are
        /// fetched only for a group that exists and was not just created; new members are created
        /// only for a positive quantity. Only members with at least one generic attribute type get
        /// a displayer. Example: two existing children, one without attribute types, plus quantity
        /// 1 gives two displayers. With no displayers it returns null.
        /// </summary>
        static private List<IGenericDisplayerControlManager> CreateControlManagers(IWindowManager windowManagerOwner, LoginView login, B2CCustomerView ownerGroup
                                                                                        , Int32 newMembersQuantity, Boolean isNewCreatedGroup)
        {
            // Cleared first so data left from an earlier construction cannot carry into this one.
            _staticExistingMembers = null;
            _staticNewMembers = null;
            _staticCreatedControlManagers = null;

            // Wait cursor during the service calls; restored just before returning.
            Cursor oldCursor = windowManagerOwner.Cursor;
            windowManagerOwner.Cursor = Cursors.WaitCursor;

            if ((ownerGroup != null) && (!isNewCreatedGroup))
            {
                B2CCustomerView[] existingChildren = B2CCustomerServiceManager.MyInstance.GetExistingFastChildren(login, ownerGroup);
                if ((existingChildren != null) && (existingChildren.Length > 0))
                {
                    _staticExistingMembers = new List<B2CCustomerView>(existingChildren);
                }
            }

            if (newMembersQuantity > 0)
            {
                B2CCustomerView[] newChildren = B2CCustomerServiceManager.MyInstance.CreateNewFastB2CCustomers(login, ownerGroup, newMembersQuantity);
                if ((newChildren != null) && (newChildren.Length > 0))
                {
                    _staticNewMembers = new List<B2CCustomerView>(newChildren);
                }
            }

            _staticCreatedControlManagers = new List<B2CCustomerDisplayerControlManager>();
            if ((_staticExistingMembers != null) && (_staticExistingMembers.Count > 0))
            {
                foreach (B2CCustomerView b2cCustomer in _staticExistingMembers)
                {
                    if ((b2cCustomer.GenericAttributeTypes != null) && (b2cCustomer.GenericAttributeTypes.Count > 0))
                    {
                        _staticCreatedControlManagers.Add(new B2CCustomerDisplayerControlManager(windowManagerOwner, login, b2cCustomer));
                    }
                }
            }
            if ((_staticNewMembers != null) && (_staticNewMembers.Count > 0))
            {
                foreach (B2CCustomerView b2cCustomer in _staticNewMembers)
                {
                    if ((b2cCustomer.GenericAttributeTypes != null) && (b2cCustomer.GenericAttributeTypes.Count > 0))
                    {
                        _staticCreatedControlManagers.Add(new B2CCustomerDisplayerControlManager(windowManagerOwner, login, b2cCustomer));
                    }
                }
            }
            List<IGenericDisplayerControlManager> controlCollection = new List<IGenericDisplayerControlManager>();
            foreach (B2CCustomerDisplayerControlManager dCM in _staticCreatedControlManagers)
            {
                controlCollection.Add(dCM);
            }
            windowManagerOwner.Cursor = oldCursor;
            return (controlCollection.Count > 0) ? controlCollection : null;
        }

        #endregion Helpers

        #region Methods

        /// <summary>
        /// Adds members in one of two ways. With search, it opens a picker of the group's candidate
        /// children and adds each chosen customer. Without search, it creates one new customer.
        /// Each added customer gets a new displayer and is marked to link, and the displayed list
        /// is refreshed only if the displayer count grew.
        /// </summary>
        public override void AddNewControlManagers(Boolean withSearch)
        {
            Cursor oldCursor = _windowManagerOwner.Cursor;
            _windowManagerOwner.Cursor = Cursors.WaitCursor;

            // Count before any change; if it is unchanged at the end, the rebuild, disposal and
            // change event below are all skipped.
            Int32 previousCreatedCMCount = _createdDisplayerControlManagers.Count;
            List<B2CCustomerDisplayerControlManager> sameRecordsCMToClear = new List<B2CCustomerDisplayerControlManager>();
            if (withSearch)
            {
                using (B2CChildrenObjectPadWindowManager objectPadWindowManager = new B2CChildrenObjectPadWindowManager(_login, _ownerGroup.Id))
                {
                    PresentationLayerHelper.ShowSecondaryWindow(_windowManagerOwner, new SecondaryWindowEventArgs(objectPadWindowManager, null));

                    if ((objectPadWindowManager.DialogResult == DialogResult.OK) && (objectPadWindowManager.SelectedIds != null) && (objectPadWindowManager.SelectedIds.Length > 0))
                    {
                        foreach (Object selectedId in objectPadWindowManager.SelectedIds)
                        {
                            if (!String.IsNullOrEmpty((String)selectedId))
                            {
                                // The group itself is never added as one of its own members.
                                if ((_ownerGroup == null) || (_ownerGroup.Id != (String)selectedId))
                                {
                                    B2CCustomerView selectedB2CCustomer = B2CCustomerServiceManager.MyInstance.GetFastB2CCustomer(_login, (String)selectedId);
                                    if (selectedB2CCustomer != null)
                                    {
                                        // A displayer already showing this customer is replaced by
                                        // the fresh one added below, so the old one is collected
                                        // for removal rather than left as a duplicate.
                                        B2CCustomerDisplayerControlManager dCMToClear = (B2CCustomerDisplayerControlManager)this.GetSpecificSubControlManager(selectedB2CCustomer.Id);
                                        if (dCMToClear != null)
                                        {
                                            sameRecordsCMToClear.Add(dCMToClear);
                                        }

                                        // Searched-in customers count as existing, so deleting one
                                        // later asks the delete question; they are not added to
                                        // the previous-links snapshot.
                                        _existingB2cCustomers[selectedB2CCustomer.Id] = selectedB2CCustomer;
                                        _b2cCustomersToLink[selectedB2CCustomer.Id] = selectedB2CCustomer;
                                        // Re-adding a customer cancels any pending unlink or
                                        // delete for it.
                                        if (_b2cCustomersToDelete.ContainsKey(selectedB2CCustomer.Id))
                                        {
                                            _b2cCustomersToDelete.Remove(selectedB2CCustomer.Id);
                                        }
                                        if (_b2cCustomersToUnlink.ContainsKey(selectedB2CCustomer.Id))
                                        {
                                            _b2cCustomersToUnlink.Remove(selectedB2CCustomer.Id);
                                        }

                                        _createdDisplayerControlManagers.Add(new B2CCustomerDisplayerControlManager(_windowManagerOwner, _login, selectedB2CCustomer));
                                    }
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Quick add asks for exactly one new customer; any other result length adds
                // nothing.
                B2CCustomerView[] createdB2CCustomers = B2CCustomerServiceManager.MyInstance.CreateNewFastB2CCustomers(_login, _ownerGroup, 1);
                if ((createdB2CCustomers != null) && (createdB2CCustomers.Length == 1))
                {
                    _createdB2cCustomers[createdB2CCustomers[0].Id] = createdB2CCustomers[0];
                    _b2cCustomersToLink[createdB2CCustomers[0].Id] = createdB2CCustomers[0];
                    if (_b2cCustomersToDelete.ContainsKey(createdB2CCustomers[0].Id))
                    {
                        _b2cCustomersToDelete.Remove(createdB2CCustomers[0].Id);
                    }
                    if (_b2cCustomersToUnlink.ContainsKey(createdB2CCustomers[0].Id))
                    {
                        _b2cCustomersToUnlink.Remove(createdB2CCustomers[0].Id);
                    }

                    _createdDisplayerControlManagers.Add(new B2CCustomerDisplayerControlManager(_windowManagerOwner, _login, createdB2CCustomers[0]));
                }
            }
            if (previousCreatedCMCount != _createdDisplayerControlManagers.Count)
            {
                if (sameRecordsCMToClear.Count > 0)
                {
                    // Replaced displayers leave the owned list before it is copied into
                    // ControlManagers.
                    foreach (B2CCustomerDisplayerControlManager cMToClear in sameRecordsCMToClear)
                    {
                        _createdDisplayerControlManagers.Remove(cMToClear);
                    }
                }

                List<IGenericDisplayerControlManager> currentCreatedCMsCollection = new List<IGenericDisplayerControlManager>();
                foreach (IGenericDisplayerControlManager dCM in _createdDisplayerControlManagers)
                {
                    currentCreatedCMsCollection.Add(dCM);
                }
                ControlManagers = new List<IGenericDisplayerControlManager>(currentCreatedCMsCollection);
                // Replaced displayers are disposed only after ControlManagers no longer lists
                // them.
                if (sameRecordsCMToClear.Count > 0)
                {
                    foreach (B2CCustomerDisplayerControlManager cMToClear in sameRecordsCMToClear)
                    {
                        cMToClear.Dispose();
                    }
                }

                // Raising the change clears the validation cache, so the result properties are
                // recomputed on the next read.
                OnOneValueChanged(ValueChangedEventArgs.Empty);
            }
            _windowManagerOwner.Cursor = oldCursor;
        }

        /// <summary>
        /// Removes one member's displayer and, for an existing member, records whether to unlink or
        /// delete it, based on the user's answer.
        /// </summary>
        public override void DeleteControlManager(IGenericDisplayerControlManager controlManager)
        {
            // Ignores null or id-less displayers, displayers not held in this instance's list, and
            // any whose customer is not currently marked to link.
            if ((controlManager == null) || String.IsNullOrEmpty(controlManager.SourceId)
                    || (!_b2cCustomersToLink.ContainsKey(controlManager.SourceId)) || (!(controlManager is B2CCustomerDisplayerControlManager))
                    || (!_createdDisplayerControlManagers.Contains(controlManager as B2CCustomerDisplayerControlManager)))
            {
                return;
            }

            Cursor oldCursor = _windowManagerOwner.Cursor;
            _windowManagerOwner.Cursor = Cursors.WaitCursor;

            // Only customers in the existing map prompt the question. A customer created in this
            // session skips it and keeps its link and created entries, losing only its displayer.
            if (_existingB2cCustomers.ContainsKey(controlManager.SourceId))
            {
                StandardMessageBoxButtons answer = HelperClass.ShowQuestionMessageBox(_windowManagerOwner, FindMessage(LocalizationEnum.DeleteLinkAndConfirmDeleteB2CCustomer), String.Empty);
                String removedKey = controlManager.SourceId;
                B2CCustomerView removedRecord = _b2cCustomersToLink[removedKey];
                _b2cCustomersToLink.Remove(removedKey);

                // Yes schedules deletion. No schedules an unlink only for a previously linked
                // customer, so a searched-in customer that was never linked is just dropped. Any
                // other answer removes it from the link map with nothing scheduled.
                if (answer == StandardMessageBoxButtons.Yes)
                {
                    _b2cCustomersToDelete[removedKey] = removedRecord;
                }
                else if ((answer == StandardMessageBoxButtons.No) && (_previousLinkedB2cCustomers.ContainsKey(removedKey)))
                {
                    _b2cCustomersToUnlink[removedKey] = removedRecord;
                }
                if (_createdB2cCustomers.ContainsKey(removedKey))
                {
                    _createdB2cCustomers.Remove(removedKey);
                }
                if (_existingB2cCustomers.ContainsKey(removedKey))
                {
                    _existingB2cCustomers.Remove(removedKey);
                }
            }

            // The displayer leaves the owned list and ControlManagers before it is disposed.
            _createdDisplayerControlManagers.Remove(controlManager as B2CCustomerDisplayerControlManager);

            List<IGenericDisplayerControlManager> genericControlManagersCollection = new List<IGenericDisplayerControlManager>();
            foreach (B2CCustomerDisplayerControlManager dCM in _createdDisplayerControlManagers)
            {
                genericControlManagersCollection.Add(dCM);
            }
            ControlManagers = new List<IGenericDisplayerControlManager>(genericControlManagersCollection);
            controlManager.Dispose();

            OnOneValueChanged(ValueChangedEventArgs.Empty);

            _windowManagerOwner.Cursor = oldCursor;
        }

        protected override void OnOneValueChanged(ValueChangedEventArgs e)
        {
            // Events raised during base construction are dropped here. _valuesValidated is still
            // false at that point anyway.
            if (!_isInitialized)
            {
                return;
            }
            // Any edit invalidates the cached result, so the next ValidateValues call or property
            // read recomputes.
            _valuesValidated = false;
            base.OnOneValueChanged(e);
        }

        /// <summary>
        /// Caches its result: once true it returns true without recomputing until OnOneValueChanged
        /// clears the flag, while a false result is recomputed on every call.
        /// </summary>
        public override Boolean ValidateValues()
        {
            if (!_valuesValidated)
            {
                // Cleared first, so a failed check leaves every result property returning null.
                PreviousLinkedFastB2CCustomers = null;
                NewLinkedFastB2CCustomers = null;
                B2CCustomersToUnlink = null;
                B2CCustomersToDelete = null;

                // Nothing is computed unless the mandatory data is filled and the base validation
                // passes.
                if (IsMandatoryDataFilled)
                {
                    _valuesValidated = base.ValidateValues();
                    if (_valuesValidated)
                    {
                        if ((_createdDisplayerControlManagers != null) && (_createdDisplayerControlManagers.Count > 0))
                        {
                            List<B2CCustomerView> previousLinkedFastB2cCustomers = new List<B2CCustomerView>();
                            List<B2CCustomerView> newLinkedFastB2CCustomers = new List<B2CCustomerView>();
                            // Splits each displayer's customer to save by the previous-links
                            // snapshot. Example: displayers for A, loaded at construction, and B,
                            // quick-added, give previous [A] and new [B]. A displayer whose
                            // customer to save is null is skipped.
                            foreach (B2CCustomerDisplayerControlManager dCM in _createdDisplayerControlManagers)
                            {
                                B2CCustomerView b2cCustomerToSave = dCM.B2CCustomerToSave;
                                if (b2cCustomerToSave != null)
                                {
                                    if (_previousLinkedB2cCustomers.ContainsKey(b2cCustomerToSave.Id))
                                    {
                                        previousLinkedFastB2cCustomers.Add(b2cCustomerToSave);
                                    }
                                    else
                                    {
                                        newLinkedFastB2CCustomers.Add(b2cCustomerToSave);
                                    }
                                }
                            }
                            PreviousLinkedFastB2CCustomers = (previousLinkedFastB2cCustomers.Count > 0) ? previousLinkedFastB2cCustomers : null;
                            NewLinkedFastB2CCustomers = (newLinkedFastB2CCustomers.Count > 0) ? newLinkedFastB2CCustomers : null;
                        }
                        // The unlink and delete lists are fresh copies of the map values, so later
                        // map edits do not change a list already handed out.
                        if ((_b2cCustomersToUnlink != null) && (_b2cCustomersToUnlink.Count > 0))
                        {
                            B2CCustomersToUnlink = new List<B2CCustomerView>(_b2cCustomersToUnlink.Values);
                        }
                        if ((_b2cCustomersToDelete != null) && (_b2cCustomersToDelete.Count > 0))
                        {
                            B2CCustomersToDelete = new List<B2CCustomerView>(_b2cCustomersToDelete.Values);
                        }
                    }
                }
            }
            return _valuesValidated;
        }

        /// <summary>
        /// Disposes every displayer still held before the base clean-up; displayers removed earlier
        /// were already disposed when they were removed.
        /// </summary>
        protected override void Dispose(Boolean disposing)
        {
            if ((_createdDisplayerControlManagers != null) && (_createdDisplayerControlManagers.Count > 0))
            {
                foreach (B2CCustomerDisplayerControlManager dCM in _createdDisplayerControlManagers)
                {
                    dCM.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion Methods
    }
}

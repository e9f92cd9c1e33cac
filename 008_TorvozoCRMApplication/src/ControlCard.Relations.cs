/*
 * Handles the card control's relation pickers for contract type, contract, block reason and
 * status, each writing the chosen id into _currentCard. The _isInitialized flag gates every
 * SelectedObjectChanged handler. OnLoad clears it while it sets the default selections, then
 * restores it and brings the card's contract into line once. A new contract type reloads the
 * contracts from CardServiceManager for the card and picks the first one. A new contract rechecks
 * the edit right to show or hide the edit button. A status change decides whether the blocking
 * reason and date are set on the card.
 */
using System;
using System.Windows.Forms;
using Torvozo.CRMServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    internal partial class ControlCard : UserControl
    {
        /// <summary>
        /// The card as edited; the caller stores it once the window is accepted.
        /// </summary>
        internal CardView Card
        {
            get { return _currentCard; }
        }

        /// <summary>
        /// The default entries found by InitializeProperties and the card's dates are shown when
        /// the control is shown.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            // base.OnLoad runs first, so the Load event has fired before the pickers are set.
            base.OnLoad(e);
            // The flag is saved and cleared so that the handlers return early if the assignments
            // below raise SelectedObjectChanged; it is restored once the pickers and dates are
            // set.
            bool initialized = _isInitialized;
            _isInitialized = false;
            // A default whose RelatedObject is null means none was found, and the picker keeps its
            // current selection.
            if (_defaultContractTypeToSelect.RelatedObject != null)
            {
                oneToOneContractType.SelectedObject = _defaultContractTypeToSelect;
            }
            if (_defaultContractToSelect.RelatedObject != null)
            {
                oneToOneContract.SelectedObject = _defaultContractToSelect;
            }
            if (_defaultReasonToSelect.RelatedObject != null)
            {
                oneToOneBlockReason.SelectedObject = _defaultReasonToSelect;
            }
            // The blocked panel follows whether the card already holds a reason, not
            // _actualStatus.
            panelBlocked.Visible = !String.IsNullOrEmpty(_currentCard.BlockingReasonId);
            dateTimePickerDeliveryDate.Value = _currentCard.DeliveryDate;
            dateTimePickerValidityEndDate.Value = _currentCard.ValidityEndDate;
            _isInitialized = initialized;
            // The card takes the type and contract shown (the defaults, for a new card).
            if (_isInitialized && _currentCard.ContractTypeId != GetSelectedId(oneToOneContractType))
            {
                // When the card's type differs from the one shown, the type handler is run by
                // hand: it stores the shown type, reloads the contracts and takes the first one.
                oneToOneContractType_SelectedObjectChanged(oneToOneContractType, EventArgs.Empty);
            }
            else
            {
                // Otherwise only the contract shown is copied into the card, which may set it to
                // null when nothing is selected.
                _currentCard.ContractId = GetSelectedId(oneToOneContract);
            }
        }

        /// <summary>
        /// Gives the Id of the ShortView inside the picker's selection. It gives null when nothing
        /// is selected, when the selection is not a OneToOneRelationStruct, or when its
        /// RelatedObject is not a ShortView.
        /// </summary>
        private static string GetSelectedId(OneToOneRelation relation)
        {
            OneToOneRelationStruct selected = relation.SelectedObject as OneToOneRelationStruct;
            ShortView view = (selected == null) ? null : selected.RelatedObject as ShortView;
            return (view == null) ? null : view.Id;
        }

        /// <summary>
        /// A new contract type changes the contracts offered; the first of them becomes the card's
        /// contract.
        /// </summary>
        private void oneToOneContractType_SelectedObjectChanged(object sender, EventArgs e)
        {
            // Ignored while OnLoad sets defaults; OnLoad calls it directly only after restoring
            // the flag.
            if (_isInitialized == false)
            {
                return;
            }
            // The type id goes into the card before GetListItem is called, because that call is
            // given the card.
            _currentCard.ContractTypeId = GetSelectedId(oneToOneContractType);
            // A null list becomes an empty array, which disables the contract picker and clears
            // both its selection and the card's ContractId.
            ShortView[] contracts = CardServiceManager.MyInstance.GetListItem(_login, _currentCard, CardDataListEnum.ContractList) ?? new ShortView[0];
            OneToOneRelationStruct[] values = Array.ConvertAll(contracts, c => new OneToOneRelationStruct(c, c.StringRepresentation));
            // With no contracts, an empty struct becomes the new default.
            _newDefaultContractToSelect = (values.Length > 0) ? values[0] : new OneToOneRelationStruct();
            oneToOneContract.FillValuesList(values);
            oneToOneContract.Enabled = values.Length > 0;
            oneToOneContract.SelectedObject = (values.Length > 0) ? _newDefaultContractToSelect : null;
            // Read back from the picker rather than taken from values[0], so the card holds what
            // the picker shows.
            _currentCard.ContractId = GetSelectedId(oneToOneContract);
        }

        private void oneToOneContract_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (_isInitialized == false)
            {
                return;
            }
            _currentCard.ContractId = GetSelectedId(oneToOneContract);
            // The edit button shows when the right is granted or null and a contract is selected.
            ValidationView rightEdit = CardServiceManager.MyInstance.GetCardRight(_login, _b2cCustomerShortView, _currentCard, CardFunctionEnum.EditContract);
            oneToOneContract.ButtonEditVisible = (rightEdit == null || rightEdit.Value == true) && oneToOneContract.SelectedObject != null;
        }

        /// <summary>
        /// Links a contract chosen from the list of the card type's contracts.
        /// </summary>
        private void oneToOneContract_BrowseButtonClicked(object sender, EventArgs e)
        {
            // The list is asked for again with the card's current type; a null list gives an empty
            // choice window.
            ShortView[] contracts = CardServiceManager.MyInstance.GetListItem(_login, _currentCard, CardDataListEnum.ContractList) ?? new ShortView[0];
            using (Torvozo.Application.ListWindowManager contractChoice = new Torvozo.Application.ListWindowManager(TypeDisplay.ListViewDetails, contracts))
            {
                contractChoice.TitleText = FindMessage(LocalizationEnum.Contract);
                GetWindowManagerToUse().OnSecondaryWindowRequired(new SecondaryWindowEventArgs(contractChoice));
                ShortView chosen = contractChoice.SelectedObject as ShortView;
                // The picker changes only on an OK result with a ShortView selected; cancelling
                // leaves both the picker and the card as they were.
                if (contractChoice.DialogResult == DialogResult.OK && chosen != null)
                {
                    oneToOneContract.SelectedObject = new OneToOneRelationStruct(chosen, chosen.StringRepresentation);
                }
            }
        }

        /// <summary>
        /// Shows the contract linked to the card.
        /// </summary>
        private void oneToOneContract_EditButtonClicked(object sender, EventArgs e)
        {
            // Shows only the contract's displayed name in an information box; nothing is changed.
            OneToOneRelationStruct selected = oneToOneContract.SelectedObject as OneToOneRelationStruct;
            if (selected != null)
            {
                Torvozo.Application.HelperClass.ShowInformationMessageBox(GetWindowManagerToUse(), selected.DisplayedName, FindMessage(LocalizationEnum.Contract));
            }
        }

        private void oneToOneBlockReason_SelectedObjectChanged(object sender, EventArgs e)
        {
            // The reason is written only while the status is Blocked; in any other state the
            // picker can change without touching the card.
            if (_isInitialized == false || _actualStatus != Status.Blocked)
            {
                return;
            }
            _currentCard.BlockingReasonId = GetSelectedId(oneToOneBlockReason);
        }

        /// <summary>
        /// Blocking a card takes the chosen reason and the current time; making it valid again
        /// clears the reason.
        /// </summary>
        private void oneToOneStatus_SelectedObjectChanged(object sender, EventArgs e)
        {
            OneToOneRelationStruct selected = oneToOneStatus.SelectedObject as OneToOneRelationStruct;
            // Choosing the current status again is ignored, so a repeated choice does not reset
            // the blocking date.
            if (_isInitialized == false || selected == null || (Status)selected.RelatedObject == _actualStatus)
            {
                return;
            }
            _actualStatus = (Status)selected.RelatedObject;
            if (_actualStatus == Status.Blocked)
            {
                // If no reason is chosen, the default one is selected before the card reads it, so
                // a blocked card gets a reason whenever a default exists.
                if (oneToOneBlockReason.SelectedObject == null && _defaultReasonToSelect.RelatedObject != null)
                {
                    oneToOneBlockReason.SelectedObject = _defaultReasonToSelect;
                }
                _currentCard.BlockingReasonId = GetSelectedId(oneToOneBlockReason);
                // The blocking date is the local time of the status change, not of the later save.
                _currentCard.BlockingDate = DateTime.Now;
            }
            else
            {
                // Only the reason is cleared; BlockingDate keeps its last value.
                _currentCard.BlockingReasonId = null;
            }
            panelBlocked.Visible = (_actualStatus == Status.Blocked);
        }
    }
}

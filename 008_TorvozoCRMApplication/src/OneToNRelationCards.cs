/*
 * Fills a one-column list with one customer's cards, fetched from the card service. It keeps the
 * add, open and delete actions in step with the selection, the rights and the number of cards the
 * customer may hold. InitializeContextOfUsing must run first, because the list and every action
 * read the login, owner and customer that it stores. Open and add both go through EditCard, which
 * shows ControlCard in a window through the owner and saves the edited card once the window ends
 * with OK. Add removes the new card again when editing is cancelled or the save fails, and each
 * operation ends by reloading the list.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using Torvozo.CRMServices;
using Torvozo.Internationalization;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// The cards of a customer: the list, and the card editor (ControlCard) in a window to create
    /// or open one. Adding is refused once the customer may hold only one card and has it.
    /// </summary>
    internal class OneToNRelationCards : OneToNRelation
    {
        /// <summary>
        /// Domain passed to the localized-text lookup together with a LocalizationEnum value.
        /// </summary>
        private const int _cLocalizationDomain = 33;

        /// <summary>
        /// FindMessage uses each member's integer value as the text number, so the member order
        /// must not change.
        /// </summary>
        private enum LocalizationEnum
        {
            ColumnCard,
            CardWindowTitle,
            DeleteCardQuestion,
        }

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        private LoginView _login;
        private IWindowManager _windowManagerOwner;
        private BasicB2CCustomer _b2cCustomer;
        /// <summary>
        /// Set by UpdateActions(bool) and kept for all later calls, so a forced disable survives
        /// selection changes and list reloads until it is cleared with false.
        /// </summary>
        private bool _forceDisabledActions;

        public OneToNRelationCards()
        {
            listViewSelection.Columns.Add(FindMessage(LocalizationEnum.ColumnCard), 320);
            Customization = OneToNRelationCustomization.Right | OneToNRelationCustomization.Open | OneToNRelationCustomization.Delete;
            OpenClicked += OneToNRelationCards_OpenClicked;
            // Changing the selection changes whether open and delete are allowed.
            listViewSelection.SelectedIndexChanged += delegate { UpdateActions(); };
        }

        public bool UseTouchScreenExtension { get; set; }

        public void InitializeContextOfUsing(LoginView login, IWindowManager windowManagerOwner, BasicB2CCustomer b2cCustomer)
        {
            _login = login;
            _windowManagerOwner = windowManagerOwner;
            _b2cCustomer = b2cCustomer;
            UpdateList();
        }

        /// <summary>Reloads the customer's cards.</summary>
        public void UpdateList()
        {
            listViewSelection.Items.Clear();
            // A null customer, or one with no id, leaves the list empty and returns before
            // UpdateActions, so the actions keep their previous state.
            if (_b2cCustomer == null || string.IsNullOrEmpty(_b2cCustomer.Id))
            {
                return;
            }
            foreach (CardView card in CardServiceManager.MyInstance.GetCards(_login, _b2cCustomer.Id))
            {
                // The item's Tag carries the CardView itself, next to its display text.
                listViewSelection.Items.Add(new ListViewItem(card.StringRepresentation) { Tag = card });
            }
            UpdateActions();
        }

        public void UpdateActions(bool forceDisabledActions)
        {
            _forceDisabledActions = forceDisabledActions;
            UpdateActions();
        }

        /// <summary>Offers add, open and delete as the rights, the selection and the number of
        /// cards allowed permit.</summary>
        public void UpdateActions()
        {
            // known stays false until InitializeContextOfUsing has supplied a customer and a
            // login, and it is also false while actions are forced off; in both cases every action
            // is off.
            bool known = _b2cCustomer != null && _login != null && !_forceDisabledActions;
            bool oneCardOnly = known && _b2cCustomer.CardsQuantityAllowed == CardQuantityEnum.One;
            // Example: a customer limited to one card who already has one listed gets no add,
            // whatever the rights. With Several, or with an empty list, add depends only on the
            // create right. Short-circuiting means the rights call runs only when the earlier
            // terms are true.
            AllowAdd = known && !(oneCardOnly && listViewSelection.Items.Count > 0)
                && CardServiceManager.MyInstance.GetObjectPadRight(_login, ObjectPadFunctionEnum.Create).Value;
            AllowOpen = known && listViewSelection.SelectedItems.Count == 1;
            // Delete needs the same conditions as open (exactly one selected card) plus the delete
            // right.
            AllowDelete = AllowOpen && CardServiceManager.MyInstance.GetObjectRight(_login, null, ObjectFunctionEnum.Delete).Value;
        }

        /// <summary>Creates a card for the customer and edits it; a cancelled card is removed again.</summary>
        public void AddCard()
        {
            CardView card = CardServiceManager.MyInstance.CreateNewCard(_login, _b2cCustomer.Id);
            // A null card means nothing was created, so the method returns without editing or
            // reloading.
            if (card == null)
            {
                return;
            }
            // A card that was created but then cancelled or refused by the service is removed, so
            // no unedited card remains with the customer.
            if (!EditCard(card, true))
            {
                CardServiceManager.MyInstance.RemoveObject(_login, card);
            }
            UpdateList();
        }

        /// <summary>Deletes the selected card after the user confirmed it.</summary>
        public void DeleteSelectedCard()
        {
            // Only the first selected card is handled, even when several are selected.
            CardView card = SelectedObjects.OfType<CardView>().FirstOrDefault();
            if (card != null && HelperClass.ShowQuestionMessageBox(_windowManagerOwner, FindMessage(LocalizationEnum.DeleteCardQuestion), card.StringRepresentation) == StandardMessageBoxButtons.Yes)
            {
                // The removal result is shown whatever it is, and the list is reloaded afterwards.
                HelperClass.ShowValidationViewMessage(_windowManagerOwner, CardServiceManager.MyInstance.RemoveObject(_login, card));
                UpdateList();
            }
        }

        /// <summary>Shows the card editor in a window; accepted, the card is stored.</summary>
        private bool EditCard(CardView card, bool isCardCreation)
        {
            // The editor and its window are both disposed when this block ends, whatever the
            // outcome.
            using (ControlCard controlCard = new ControlCard())
            using (SecondaryWindowManager cardWindow = new SecondaryWindowManager(null, FindMessage(LocalizationEnum.CardWindowTitle), string.Empty, null, card.StringRepresentation))
            {
                controlCard.InitializeProperties(_windowManagerOwner, _login, _b2cCustomer, card, isCardCreation);
                cardWindow.Size = new System.Drawing.Size(480, 420);
                _windowManagerOwner.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(cardWindow, controlCard));
                // The outcome is read from the window's DialogResult right after the owner has
                // shown it.
                if (cardWindow.DialogResult != DialogResult.OK)
                {
                    return false;
                }
                // The customer id of the card that was passed in is copied onto the edited card
                // before saving, so the stored card stays with that customer.
                controlCard.Card.B2CCustomerId = card.B2CCustomerId;
                ValidationView result = CardServiceManager.MyInstance.UpdateObject(_login, controlCard.Card);
                HelperClass.ShowValidationViewMessage(_windowManagerOwner, result);
                // Returning the save's own result lets AddCard remove a card that the service
                // refused.
                return result.Value;
            }
        }

        private void OneToNRelationCards_OpenClicked(object sender, EventArgs e)
        {
            CardView card = SelectedObjects.OfType<CardView>().FirstOrDefault();
            if (card != null)
            {
                // The edit result is ignored here; the list is reloaded either way.
                EditCard(card, false);
                UpdateList();
            }
        }
    }
}

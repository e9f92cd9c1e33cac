/*
 * Lets the user pick orders, limited to label creation, and on OK asks which letters, mails or
 * labels to produce and sends each request to the order service. FinishProcess runs the base step
 * and opens LabelsOrderCheckListWindowManager as a secondary window. It then fetches each selected
 * order's full view to sort its id into delivery-letter, non-conformity and label lists, and
 * handles each chosen output in turn. Mail outputs first need a valid e-mail configuration, which
 * is checked at most once per run. The type displays, accept button text and stored login supply
 * the pad's captions and the service calls.
 */
using System;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using Torvozo.CRMServices;
using System.Collections.Generic;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Object Pad window manager for orders
    /// </summary>
    public class LabelsOrderObjectPadWindowManager : BasicOrderObjectPadWindowManager
    {
        #region Construction and initialization
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="login">Authenticated user for whom the instance to be created </param>
        public LabelsOrderObjectPadWindowManager(LoginView login): base(login, new OrderLimitationView(OrderLimitationEnum.LabelCreation)) 
        {
            // Kept because FinishProcess needs the login for every order lookup and production
            // call.
            _login = login;
        }
        #endregion

        #region Overriden methods
        /// <summary>
        /// Handles type for which current dialog is created
        /// </summary>
        public override TypeDisplay[] HandledTypes
        {
            get
            {
                // Built on first access and reused afterwards. The pad handles orders and order
                // payments.
                if (_handledTypes == null)
                {
                    _handledTypes = new TypeDisplay[] { HelperClass.OrderTypeDisplay, HelperClass.OrderPaymentTypeDisplay };
                }
                return _handledTypes;
            }
        }

        /// <summary>
        /// Handles type for which current dialog is created
        /// </summary>
        public override TorvoZo.Windows.Forms.TypeDisplay MyTypeDisplay
        {
            get
            {
                // The flag is never cleared here, so every get copies the shared all-orders pad
                // display from HelperClass.
                if(_isMyTypeDisplayInitNeeded)
                {
                    _myTypeDisplay = HelperClass.OrderPadTypeDisplayForAllOrders;
                }
                return _myTypeDisplay;
            }
        }

        public override string AcceptButtonText
        {
            get
            {
                // Looked up on first use as text 0 in domain 21. A null lookup is retried on the
                // next get.
                if (_acceptButtonText == null)
                {
                    _acceptButtonText = FindMessage(LocalizationEnum.ProduceLettersLabels);
                }
                return _acceptButtonText;
            }
        }

        /// <summary>
        /// Replace main window with selected window
        /// </summary>
        /// <returns></returns>
        public override bool FinishProcess()
        {
            // This result is returned unless the user cancels the letter/label choice, which
            // returns false instead.
            bool result = base.FinishProcess();
            // Production starts only on OK with at least one selected id. Otherwise the base
            // result is returned without opening the choice window.
            if ((DialogResult == DialogResult.OK) && (SelectedIds != null) && (SelectedIds.Length > 0))
            {
                Cursor oldCursor = Cursor;
                // The wait cursor stays on through all service calls. It is restored on both the
                // cancel exit and the normal exit.
                Cursor = Cursors.WaitCursor;
                using (LabelsOrderCheckListWindowManager letterLabelChoice = new LabelsOrderCheckListWindowManager())
                {
                    // The choice window is shown through the secondary-window event, and its
                    // DialogResult is read straight after. So the request has to return only once
                    // the user has answered. The using block disposes the window, freeing its icon
                    // and image.
                    OnSecondaryWindowRequired(new TorvoZo.Windows.Forms.SecondaryWindowEventArgs(letterLabelChoice, null));
                    if (letterLabelChoice.DialogResult == DialogResult.OK)
                    {
                        // Confirming with nothing ticked produces nothing and still returns the
                        // base result.
                        if ((letterLabelChoice.SelectedItems != null) && (letterLabelChoice.SelectedItems.Length > 0))
                        { 
                            //Fill the list of orders to be treated
                            List<string> orderDeliveryLetter = new List<string>();
                            List<string> orderNoConformityLetter = new List<string>();
                            List<string> orderLabel = new List<string>();

                            // Each order is fetched in full, and ids whose view comes back null
                            // are skipped. One order can land in several lists: a produced,
                            // postal, invalid order goes into all three, while a checked order
                            // that is not yet produced goes only into the label list.
                            foreach (string selectedOrderId in SelectedIds)
                            {
                                OrderView selectedOrder = (OrderView)OrderServiceManager.MyInstance.GetFullView(_login, selectedOrderId);

                                if (selectedOrder != null)
                                {
                                    if (selectedOrder.Status == OrderStatusEnum.Produced && selectedOrder.DeliveryMode == OrderDeliveryModeEnum.ByPostal)
                                    {
                                        orderDeliveryLetter.Add(selectedOrder.Id);
                                    }
                                    if (selectedOrder.ConformityStatus == OrderConformityStatusEnum.Invalid || selectedOrder.ConformityStatus == OrderConformityStatusEnum.Incomplete)
                                    {
                                        orderNoConformityLetter.Add(selectedOrder.Id);
                                    }
                                    orderLabel.Add(selectedOrder.Id);
                                }
                            }

                            // emailConfNotValid blocks both mail outputs once the configuration
                            // fails. checkEmailConfiguration makes the configuration check run at
                            // most once, at the first mail choice met.
                            bool emailConfNotValid = false;
                            bool checkEmailConfiguration = true;
                            ValidationView validation = null;
                            foreach (OneToNRelationStruct letterLabelRelation in letterLabelChoice.SelectedItems)
                            {
                                // Items whose related object is null or not a
                                // LetterLabelProducible are ignored.
                                if (letterLabelRelation.RelatedObject is LetterLabelProducible)
                                {
                                    LetterLabelProducible letterLabelProducible = (LetterLabelProducible)letterLabelRelation.RelatedObject;

                                    //Checks if the email configuration is still valid.
                                    if (!emailConfNotValid && checkEmailConfiguration)
                                    {
                                        if (letterLabelProducible == LetterLabelProducible.DeliveryMail
                                            || letterLabelProducible == LetterLabelProducible.NoConformityMail)
                                        {
                                            EMailConfigurationView emailConfig = EMailServiceManager.MyInstance.GetEMailConfiguration();
                                            validation = Torvozo.Application.HelperClass.ValidateEMailConfiguration(emailConfig);
                                            // On failure the message is shown once and both mail
                                            // outputs are skipped. Letters and labels are still
                                            // produced.
                                            if (validation != null && validation.Value == false)
                                            {
                                                emailConfNotValid = true;
                                                Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validation);
                                            }
                                            //It's enough to check this once.
                                            checkEmailConfiguration = false;
                                        }
                                    }


                                    // Each letter or label output goes out as one batch call over
                                    // its whole list, even when that list is empty. Each result is
                                    // shown to the user.
                                    if (letterLabelProducible == LetterLabelProducible.DeliveryLetter)
                                    {
                                        validation = OrderServiceManager.MyInstance.ProduceLettersAndLabels(_login, OrderLetterAndLabelEnum.DeliveryLetter, orderDeliveryLetter.ToArray(), true);
                                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validation);
                                    }

                                    if (!emailConfNotValid && letterLabelProducible == LetterLabelProducible.DeliveryMail)
                                    {
                                        // Mails are sent one order per call. With three
                                        // delivery-letter ids the service is called three times,
                                        // each with a one-element array, and three results are
                                        // shown.
                                        List<string> tempListOrderId = new List<string>();

                                        foreach (string orderId in orderDeliveryLetter)
                                        {
                                            //Perform single mail jobs.
                                            tempListOrderId.Add(orderId);
                                            validation = OrderServiceManager.MyInstance.ProduceLettersAndLabels(_login, OrderLetterAndLabelEnum.EMailDelivery, tempListOrderId.ToArray(), true);
                                            Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validation);
                                            // Clearing the list limits the next call to the next
                                            // order's id alone.
                                            tempListOrderId.Clear();
                                        }
                                    }

                                    if (letterLabelProducible == LetterLabelProducible.NoConformityLetter)
                                    {
                                        validation = OrderServiceManager.MyInstance.ProduceLettersAndLabels(_login, OrderLetterAndLabelEnum.NoConformityLetter, orderNoConformityLetter.ToArray(), true);
                                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validation);
                                    }

                                    // Uses the non-conformity list and follows the same
                                    // one-order-per-call rule as the delivery mails.
                                    if (!emailConfNotValid && letterLabelProducible == LetterLabelProducible.NoConformityMail)
                                    {
                                        List<string> tempListOrderId = new List<string>();

                                        foreach (string orderId in orderNoConformityLetter)
                                        {
                                            //Perform single mail jobs.
                                            tempListOrderId.Add(orderId);
                                            validation = OrderServiceManager.MyInstance.ProduceLettersAndLabels(_login, OrderLetterAndLabelEnum.EMailNoConformity, tempListOrderId.ToArray(), true);
                                            Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validation);
                                            tempListOrderId.Clear();
                                        }
                                    }

                                    if (letterLabelProducible == LetterLabelProducible.Labels)
                                    {
                                        // Every order that was found, whatever its status, is in
                                        // the label list.
                                        validation = OrderServiceManager.MyInstance.ProduceLettersAndLabels(_login, OrderLetterAndLabelEnum.ReservationLabel, orderLabel.ToArray(), true);
                                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validation);
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        // Cancelling the choice returns false, overriding the base result.
                        Cursor = oldCursor;
                        return false;
                    }
                }
                Cursor = oldCursor;
            }
            return result;
        }
        #endregion

        #region Internationalization
        /// <summary>
        /// Enumeration describing the localization constants
        /// </summary>
        private enum LocalizationEnum
        {
            ProduceLettersLabels
        }

        private const int _cLocalizationDomain = 21;

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }
        #endregion

        #region Members
        /// <summary>
        /// Set once in the constructor and used for all service calls in FinishProcess.
        /// </summary>
        private readonly LoginView _login;

        private bool _isMyTypeDisplayInitNeeded = true;
        /// <summary>
        /// Caches for the overridden properties. Null means not yet computed.
        /// </summary>
        private TypeDisplay[] _handledTypes = null;
        private TypeDisplay _myTypeDisplay = null;

        private string _acceptButtonText = null;
        #endregion
    }
}

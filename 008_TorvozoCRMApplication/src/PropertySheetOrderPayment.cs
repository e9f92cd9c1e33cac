/*
 * Edits one or several OrderPayment objects in a modal property sheet. BindProperties picks the
 * working object, which is the single bound payment or a clone of the first when several are
 * bound. The OrderPayment setter then subscribes to that object's PropertyChanged and pushes its
 * values into the controls. Each control's change handler writes edits straight into the working
 * object, whose PropertyChanged re-shows the customer and recomputes the mandatory flags.
 * SaveBoundObjects copies the fields of enabled controls from the working object onto the other
 * bound payments and saves every bound payment.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Property sheet of an order payment: the paying customer, the dates, the payment type and the
    /// amount in its currency. The customer and a positive amount are mandatory.
    /// </summary>
    internal partial class PropertySheetOrderPayment : PropertySheetControl
    {
        /// <summary>
        /// The enum's ordinal values are the message numbers inside this localization domain, so
        /// inserting or reordering members changes which text each label receives.
        /// </summary>
        private const int _cLocalizationDomain = 30;

        private enum LocalizationEnum
        {
            B2CCustomer,
            Reference,
            ExternalRef,
            Comment,
            OrderPaymentDate,
            EncashmentDate,
            ValidityEndDate,
            ValidityEndDateUnknown,
            PaymentType,
            Amount,
            Currency,
        }

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        private readonly LoginView _login;
        private readonly IWindowManager _windowManagerOwner;
        private readonly bool _isReadOnly;
        private OrderPayment _orderPayment;
        /// <summary>
        /// Built once in the constructor; ShowValues matches the payment's type id against these
        /// same instances so that the selected object is one the control already holds.
        /// </summary>
        private OneToOneRelationStruct[] _paymentTypes;

        public PropertySheetOrderPayment(IWindowManager windowManagerOwner, LoginView login, bool isReadOnly, bool allowNavigation)
            : base(login, OrderServiceManager.MyInstance, HelperClass.OrderPaymentTypeDisplay)
        {
            // Controls must exist before LoadMessages and SetLabelControls touch them, so
            // InitializeComponent runs first.
            InitializeComponent();
            _login = login;
            _windowManagerOwner = windowManagerOwner;
            _isReadOnly = isReadOnly;
            AllowItemNavigation = allowNavigation;
            LoadMessages();

            this.SetLabelControls(massEditionLabelB2CCustomer, oneToOneB2CCustomer);
            this.SetLabelControls(massEditionLabelExternalRef, textBoxExternalRef);
            this.SetLabelControls(massEditionLabelComment, textBoxComment);
            this.SetLabelControls(massEditionLabelOrderPaymentDate, dateTimePickerOrderPaymentDate);
            this.SetLabelControls(massEditionLabelEncashmentDate, dateTimePickerEncashmentDate);
            this.SetLabelControls(massEditionLabelValidityEndDate, dateTimePickerValidityEndDate);
            this.SetLabelControls(massEditionLabelPaymentType, oneToOneRelationPaymentType);
            this.SetLabelControls(massEditionLabelAmount, numericUpDownAmount);

            ShortView[] paymentTypes = OrderServiceManager.MyInstance.GetListItem(_login, null, OrderDataListEnum.PaymentTypes);
            // A null list from the service becomes an empty array, because Array.ConvertAll throws
            // on a null array.
            _paymentTypes = Array.ConvertAll(paymentTypes ?? new ShortView[0], p => new OneToOneRelationStruct(p, p.StringRepresentation));
            oneToOneRelationPaymentType.FillValuesList(_paymentTypes);
            foreach (CurrencyView currency in CurrencyServiceManager.MyInstance.GetCurrencies())
            {
                // The combo holds currency id strings, and both ShowValues and the currency
                // handler rely on SelectedItem being such an id.
                comboBoxCurrency.Items.Add(currency.Id);
            }
        }

        public override bool IsReadOnly
        {
            get { return _isReadOnly; }
        }

        public override bool ShowAsModalDialog
        {
            get { return true; }
        }

        private OrderPayment OrderPayment
        {
            get { return _orderPayment; }
            set
            {
                // The handler is detached from the previous payment first, so an old object can no
                // longer refresh this sheet.
                if (_orderPayment != null)
                {
                    _orderPayment.PropertyChanged -= OrderPayment_PropertyChanged;
                }
                _orderPayment = value;
                if (_orderPayment != null)
                {
                    _orderPayment.PropertyChanged += OrderPayment_PropertyChanged;
                }
                // Because _orderPayment is already assigned, every control value set by ShowValues
                // fires its change handler, which writes that value back into the payment.
                ShowValues();
            }
        }

        protected override void BindProperties()
        {
            // Binding happens only when no OrderPayment is the working object yet; later calls
            // keep the existing working object.
            if (WorkingObject == null || !(WorkingObject is OrderPayment))
            {
                // One payment is edited in place, several through a copy of the first one.
                WorkingObject = (boundObjects.Count == 1) ? (IStorableObject)boundObjects[0] : (IStorableObject)((OrderPayment)boundObjects[0]).Clone();
                // Assigning through the property subscribes to change notifications and fills the
                // controls.
                OrderPayment = (OrderPayment)WorkingObject;
                panelUserControl.Enabled = !_isReadOnly;
            }
        }

        public override void SaveBoundObjects()
        {
            // Without a working object nothing is saved, not even the bound payments.
            if (OrderPayment == null)
            {
                return;
            }
            foreach (OrderPayment orderPayment in boundObjects)
            {
                // The working object is the source of the values, so it is not copied onto itself;
                // with one bound payment it is boundObjects[0], and that payment is only saved.
                if (orderPayment != OrderPayment)
                {
                    // Only fields whose editing control is enabled are copied; a disabled control
                    // leaves that field unchanged on the other payments.
                    if (oneToOneB2CCustomer.Enabled) orderPayment.B2CCustomerId = OrderPayment.B2CCustomerId;
                    if (textBoxExternalRef.Enabled) orderPayment.ExternalReference = OrderPayment.ExternalReference;
                    if (textBoxComment.Enabled) orderPayment.Comment = OrderPayment.Comment;
                    if (dateTimePickerOrderPaymentDate.Enabled) orderPayment.OrderPaymentDate = OrderPayment.OrderPaymentDate;
                    if (dateTimePickerEncashmentDate.Enabled) orderPayment.EncashmentDate = OrderPayment.EncashmentDate;
                    if (dateTimePickerValidityEndDate.Enabled) orderPayment.ValidityEndDate = OrderPayment.ValidityEndDate;
                    if (oneToOneRelationPaymentType.Enabled) orderPayment.PaymentTypeId = OrderPayment.PaymentTypeId;
                    // Amount and currency are copied together under the amount control's Enabled
                    // flag; the currency combo's own state is not consulted.
                    if (numericUpDownAmount.Enabled)
                    {
                        orderPayment.CurrencyAmount = OrderPayment.CurrencyAmount;
                        orderPayment.CurrencyId = OrderPayment.CurrencyId;
                    }
                }
                orderPayment.Save();
            }
        }

        private void LoadMessages()
        {
            // The reference label is a plain Label and the check box gets bare text; the other
            // captions are passed through the colon format with an empty second part.
            massEditionLabelB2CCustomer.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.B2CCustomer), String.Empty);
            labelReference.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Reference), String.Empty);
            massEditionLabelExternalRef.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.ExternalRef), String.Empty);
            massEditionLabelComment.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Comment), String.Empty);
            massEditionLabelOrderPaymentDate.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.OrderPaymentDate), String.Empty);
            massEditionLabelEncashmentDate.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.EncashmentDate), String.Empty);
            massEditionLabelValidityEndDate.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.ValidityEndDate), String.Empty);
            checkBoxValidityEndDateUnknown.Text = FindMessage(LocalizationEnum.ValidityEndDateUnknown);
            massEditionLabelPaymentType.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.PaymentType), String.Empty);
            massEditionLabelAmount.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Amount), String.Empty);
        }

        /// <summary>Shows the payment's values; the change handlers then write edits back.</summary>
        private void ShowValues()
        {
            if (OrderPayment == null)
            {
                return;
            }
            textBoxReference.Text = OrderPayment.InternalReference;
            ShowB2CCustomer();
            textBoxExternalRef.Text = OrderPayment.ExternalReference;
            textBoxComment.Text = OrderPayment.Comment;
            dateTimePickerOrderPaymentDate.Value = PresentableDate(OrderPayment.OrderPaymentDate);
            dateTimePickerEncashmentDate.Value = PresentableDate(OrderPayment.EncashmentDate);
            dateTimePickerValidityEndDate.Value = PresentableDate(OrderPayment.ValidityEndDate);
            checkBoxValidityEndDateUnknown.Checked = OrderPayment.ValidityEndDateUnknown;
            // When no type matches, including a null PaymentTypeId, the control keeps whatever it
            // selected before.
            foreach (OneToOneRelationStruct paymentType in _paymentTypes)
            {
                if (((ShortView)paymentType.RelatedObject).Id == OrderPayment.PaymentTypeId)
                {
                    oneToOneRelationPaymentType.SelectedObject = paymentType;
                }
            }
            // NumericUpDown throws when Value is outside Minimum..Maximum (0 to 1,000,000 here),
            // so the amount is clamped. A stored −50 shows as 0 and 2,500,000 shows as 1,000,000,
            // and the ValueChanged handler then writes the clamped figure into the payment.
            numericUpDownAmount.Value = Math.Max(numericUpDownAmount.Minimum, Math.Min(numericUpDownAmount.Maximum, OrderPayment.CurrencyAmount));
            comboBoxCurrency.SelectedItem = OrderPayment.CurrencyId;
            // This runs last, after every control reflects the payment.
            SetMandatoriesDataFilled();
        }

        private static DateTime PresentableDate(DateTime date)
        {
            // A DateTimePicker cannot hold a value earlier than MinimumDateTime, so such a date,
            // such as DateTime.MinValue, is shown as today; through the ValueChanged handler,
            // today is then written into the payment.
            return date < DateTimePicker.MinimumDateTime ? DateTime.Today : date;
        }

        private void ShowB2CCustomer()
        {
            // An empty id or a lookup returning null leaves the control with an empty list and no
            // selection. Otherwise the list holds only this customer, so the control can display
            // it; choosing another customer goes through the browse button.
            ShortView customer = string.IsNullOrEmpty(OrderPayment.B2CCustomerId) ? null : B2CCustomerServiceManager.MyInstance.GetShortView(_login, OrderPayment.B2CCustomerId);
            if (customer == null)
            {
                oneToOneB2CCustomer.FillValuesList(new OneToOneRelationStruct[0]);
                oneToOneB2CCustomer.SelectedObject = null;
            }
            else
            {
                OneToOneRelationStruct relation = new OneToOneRelationStruct(customer, customer.StringRepresentation);
                oneToOneB2CCustomer.FillValuesList(new[] { relation });
                oneToOneB2CCustomer.SelectedObject = relation;
            }
        }

        private void SetMandatoriesDataFilled()
        {
            // Two separate results: the customer panel needs only a customer id, while the sheet
            // as a whole also needs an amount above zero. With a customer and an amount of 0, the
            // panel counts as filled but the sheet does not.
            bool filled = OrderPayment != null && !string.IsNullOrEmpty(OrderPayment.B2CCustomerId) && OrderPayment.CurrencyAmount > 0;
            mandatoryPanelB2CCustomer.Filled = OrderPayment != null && !string.IsNullOrEmpty(OrderPayment.B2CCustomerId);
            SetMandatoryDataFilled(filled);
        }

        private void OrderPayment_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Reloading the customer display here is how a customer picked through the browse
            // button reaches the relation control.
            if (e.PropertyName == "B2CCustomerId")
            {
                ShowB2CCustomer();
            }
            SetMandatoriesDataFilled();
        }

        private void oneToOneB2CCustomer_BrowseButtonClicked(object sender, EventArgs e)
        {
            if (OrderPayment == null)
            {
                return;
            }
            using (Torvozo.Application.ObjectPadWindowManager objectPad = new B2CCustomerObjectPadWindowManager(_login, false))
            {
                PresentationLayerHelper.OnSecondaryWindowRequired(FindForm(), new SecondaryWindowEventArgs(objectPad, null));
                // The choice is applied only when the pad reports OK with exactly one id selected;
                // a cancelled pad or a multiple selection changes nothing.
                if (objectPad.DialogResult == DialogResult.OK && objectPad.SelectedIds != null && objectPad.SelectedIds.Length == 1)
                {
                    // The assignment raises PropertyChanged, which re-shows the customer and
                    // updates the mandatory flags.
                    OrderPayment.B2CCustomerId = (string)objectPad.SelectedIds[0];
                }
            }
        }

        private void textBoxExternalRef_TextChanged(object sender, EventArgs e)
        {
            if (OrderPayment != null) OrderPayment.ExternalReference = textBoxExternalRef.Text;
        }

        private void textBoxComment_TextChanged(object sender, EventArgs e)
        {
            if (OrderPayment != null) OrderPayment.Comment = textBoxComment.Text;
        }

        private void dateTimePickerOrderPaymentDate_ValueChanged(object sender, EventArgs e)
        {
            if (OrderPayment != null) OrderPayment.OrderPaymentDate = dateTimePickerOrderPaymentDate.Value;
        }

        private void dateTimePickerEncashmentDate_ValueChanged(object sender, EventArgs e)
        {
            if (OrderPayment != null) OrderPayment.EncashmentDate = dateTimePickerEncashmentDate.Value;
        }

        private void dateTimePickerValidityEndDate_ValueChanged(object sender, EventArgs e)
        {
            if (OrderPayment != null) OrderPayment.ValidityEndDate = dateTimePickerValidityEndDate.Value;
        }

        private void checkBoxValidityEndDateUnknown_CheckedChanged(object sender, EventArgs e)
        {
            if (OrderPayment == null)
            {
                return;
            }
            OrderPayment.ValidityEndDateUnknown = checkBoxValidityEndDateUnknown.Checked;
            // The date picker is enabled only while the end date is known and the check box itself
            // is enabled, so a disabled check box also disables the picker.
            dateTimePickerValidityEndDate.Enabled = !checkBoxValidityEndDateUnknown.Checked && checkBoxValidityEndDateUnknown.Enabled;
        }

        private void oneToOneRelationPaymentType_SelectedObjectChanged(object sender, EventArgs e)
        {
            OneToOneRelationStruct selected = oneToOneRelationPaymentType.SelectedObject as OneToOneRelationStruct;
            // The null entry allowed by WithNullObject, or no selection at all, clears the payment
            // type id.
            if (OrderPayment != null) OrderPayment.PaymentTypeId = (selected == null) ? null : ((ShortView)selected.RelatedObject).Id;
        }

        private void numericUpDownAmount_ValueChanged(object sender, EventArgs e)
        {
            if (OrderPayment != null) OrderPayment.CurrencyAmount = numericUpDownAmount.Value;
        }

        private void comboBoxCurrency_SelectedIndexChanged(object sender, EventArgs e)
        {
            // A null selection is ignored, so losing the combo selection never erases the
            // payment's currency.
            if (OrderPayment != null && comboBoxCurrency.SelectedItem != null) OrderPayment.CurrencyId = (string)comboBoxCurrency.SelectedItem;
        }
    }
}

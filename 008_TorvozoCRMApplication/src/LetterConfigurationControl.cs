/*
 * Builds a three-column grid with one row per printer, template, subject or production setting.
 * Each row is wired both ways to one property of the window manager: the control starts from the
 * getter, and every edit goes straight back through the setter. Template rows get a third-column
 * button that puts the manager's default template into the text; the other text rows get an empty
 * filler label instead. The control listens to the manager's PropertyChanged to enable or disable
 * the export path box. Once it sits on a secondary window, it also handles that window's Accepting
 * event to cancel acceptance of an invalid configuration; both subscriptions are removed on
 * dispose.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Torvozo.Internationalization;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// The letter-configuration form: the printers, the letters, labels and mails to produce with
    /// their templates and subjects, and the data export. Accepted, its window asks the window
    /// manager whether the configuration is valid and stays open when it is not (the manager then
    /// rolls the configuration back).
    /// </summary>
    public class LetterConfigurationControl : UserControl
    {
        /// <summary>
        /// Domain passed to the localized-text lookup; together with a LocalizationEnum value it
        /// selects one text.
        /// </summary>
        private const int _cLocalizationDomain = 34;

        /// <summary>
        /// Member order matters: FindMessage passes each member's integer value as the text number,
        /// so inserting or reordering members changes which text every label shows.
        /// </summary>
        private enum LocalizationEnum
        {
            LetterPrinter,
            ProduceReservationLetter,
            ReservationLetterTemplate,
            ProduceNonconformityLetter,
            NonconformityLetterTemplate,
            ProduceNonconformityLabel,
            LabelPrinter,
            ProduceLabel,
            LabelTemplate,
            ProduceReservationMail,
            ReservationMailTemplate,
            ReservationMailSubject,
            ProduceNonconformityMail,
            NonconformityMailTemplate,
            NonconformityMailSubject,
            ProduceDataExport,
            FilePathDataExport,
            ProduceIssuingReport,
            /// <summary>
            /// Caption of the buttons that reset a template box, not a row of its own.
            /// </summary>
            DefaultTemplate,
        }

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        private readonly LetterConfigWindowManager _windowManager;
        /// <summary>
        /// Three columns: label, value, and template button or filler. AddCheck spans each check
        /// box over all three columns, so every row fills exactly three cells. AutoScroll lets the
        /// long list scroll in a small window.
        /// </summary>
        private readonly TableLayoutPanel _table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 3, AutoScroll = true };
        /// <summary>
        /// Kept so UpdateEnabledControls can reach the export path box; every other box is reached
        /// only through its own closures.
        /// </summary>
        private TextBox _textBoxFilePathDataExport;
        /// <summary>
        /// Form whose Accepting event is currently handled; it is kept so the handler can be
        /// detached when the control changes parent or is disposed.
        /// </summary>
        private TorvoZo.Windows.Forms.SecondaryWindowForm _parentForm;

        public LetterConfigurationControl(LetterConfigWindowManager windowManager)
        {
            _windowManager = windowManager;
            // The table places controls in the order they are added, so the order of these calls
            // is the on-screen order. A null last argument means the row gets no default-template
            // button.
            AddText(LocalizationEnum.LetterPrinter, () => _windowManager.LetterPrinter, v => _windowManager.LetterPrinter = v, null);
            AddCheck(LocalizationEnum.ProduceReservationLetter, () => _windowManager.ProduceReservationLetter, v => _windowManager.ProduceReservationLetter = v);
            AddText(LocalizationEnum.ReservationLetterTemplate, () => _windowManager.ReservationLetterTemplate, v => _windowManager.ReservationLetterTemplate = v, _windowManager.GetReservationLetterDefaultTemplate);
            AddCheck(LocalizationEnum.ProduceNonconformityLetter, () => _windowManager.ProduceNonconformityLetter, v => _windowManager.ProduceNonconformityLetter = v);
            AddText(LocalizationEnum.NonconformityLetterTemplate, () => _windowManager.NonconformityLetterTemplate, v => _windowManager.NonconformityLetterTemplate = v, _windowManager.GetNonConformityLetterDefaultTemplate);
            AddCheck(LocalizationEnum.ProduceNonconformityLabel, () => _windowManager.ProduceNonconformityLabel, v => _windowManager.ProduceNonconformityLabel = v);
            AddText(LocalizationEnum.LabelPrinter, () => _windowManager.LabelPrinter, v => _windowManager.LabelPrinter = v, null);
            AddCheck(LocalizationEnum.ProduceLabel, () => _windowManager.ProduceLabel, v => _windowManager.ProduceLabel = v);
            AddText(LocalizationEnum.LabelTemplate, () => _windowManager.LabelTemplate, v => _windowManager.LabelTemplate = v, _windowManager.GetLabelDefaultTemplate);
            AddCheck(LocalizationEnum.ProduceReservationMail, () => _windowManager.ProduceReservationMail, v => _windowManager.ProduceReservationMail = v);
            AddText(LocalizationEnum.ReservationMailTemplate, () => _windowManager.ReservationMailTemplate, v => _windowManager.ReservationMailTemplate = v, _windowManager.GetReservationMailDefaultTemplate);
            AddText(LocalizationEnum.ReservationMailSubject, () => _windowManager.ReservationMailSubject, v => _windowManager.ReservationMailSubject = v, null);
            AddCheck(LocalizationEnum.ProduceNonconformityMail, () => _windowManager.ProduceNonconformityMail, v => _windowManager.ProduceNonconformityMail = v);
            AddText(LocalizationEnum.NonconformityMailTemplate, () => _windowManager.NonconformityMailTemplate, v => _windowManager.NonconformityMailTemplate = v, _windowManager.GetNonconformityMailDefaultTemplate);
            AddText(LocalizationEnum.NonconformityMailSubject, () => _windowManager.NonconformityMailSubject, v => _windowManager.NonconformityMailSubject = v, null);
            AddCheck(LocalizationEnum.ProduceDataExport, () => _windowManager.ProduceDataExport, v => _windowManager.ProduceDataExport = v);
            _textBoxFilePathDataExport = AddText(LocalizationEnum.FilePathDataExport, () => _windowManager.FilePathDataExport, v => _windowManager.FilePathDataExport = v, null);
            AddCheck(LocalizationEnum.ProduceIssuingReport, () => _windowManager.ProduceIssuingReport, v => _windowManager.ProduceIssuingReport = v);
            Controls.Add(_table);
            // The subscription is made after all rows exist and is followed by an immediate
            // update, so the export path box starts in the right state even if the manager never
            // raises a change.
            _windowManager.PropertyChanged += WindowManager_PropertyChanged;
            UpdateEnabledControls();
        }

        private TextBox AddText(LocalizationEnum label, Func<string> getter, Action<string> setter, Func<string> defaultTemplate)
        {
            // The getter is read only here, when the row is built; from then on the row only
            // writes to the manager.
            TextBox textBox = new TextBox { Width = 320, Text = getter() };
            // Each change writes the whole text back through the setter, so the manager receives
            // every intermediate value while the user types, not just the final one.
            textBox.TextChanged += delegate { setter(textBox.Text); };
            _table.Controls.Add(new Label { Text = FindMessage(label), AutoSize = true });
            _table.Controls.Add(textBox);
            if (defaultTemplate != null)
            {
                Button button = new Button { Text = FindMessage(LocalizationEnum.DefaultTemplate), AutoSize = true };
                // Setting Text raises TextChanged, so the default template also reaches the
                // manager through the setter attached above.
                button.Click += delegate { textBox.Text = defaultTemplate(); };
                _table.Controls.Add(button);
            }
            else
            {
                // An empty filler keeps three cells in the row, so the next row still starts in
                // the first column.
                _table.Controls.Add(new Label());
            }
            return textBox;
        }

        private void AddCheck(LocalizationEnum label, Func<bool> getter, Action<bool> setter)
        {
            CheckBox checkBox = new CheckBox { Text = FindMessage(label), AutoSize = true, Checked = getter() };
            checkBox.CheckedChanged += delegate { setter(checkBox.Checked); };
            _table.Controls.Add(checkBox);
            // Spanning all three columns keeps the cell count at three per row, the same as for
            // the text rows.
            _table.SetColumnSpan(checkBox, 3);
        }

        private void UpdateEnabledControls()
        {
            // EnabledControls is a flag set, and the box is enabled only when the
            // AutomaticDataExportProduction bit is in it. For example, a value holding that bit
            // plus others enables the box, while zero disables it.
            _textBoxFilePathDataExport.Enabled = (_windowManager.EnabledControls & Controls4LetterConfigurationWindowEnum.AutomaticDataExportProduction) != 0;
        }

        private void WindowManager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Only changes to the flag set matter here; other property notifications are ignored.
            if (e.PropertyName == "EnabledControls")
            {
                UpdateEnabledControls();
            }
        }

        protected override void OnParentChanged(EventArgs e)
        {
            base.OnParentChanged(e);
            // The control can be moved to another parent, so the old form's handler is removed
            // before the new form is looked up; this keeps the handler attached at most once.
            if (_parentForm != null)
            {
                _parentForm.Accepting -= ParentForm_Accepting;
            }
            // When the containing form is not a SecondaryWindowForm, or there is none, no
            // acceptance check is installed.
            _parentForm = FindForm() as TorvoZo.Windows.Forms.SecondaryWindowForm;
            if (_parentForm != null)
            {
                _parentForm.Accepting += ParentForm_Accepting;
            }
        }

        /// <summary>An accepted configuration that is not valid keeps the window open.</summary>
        private void ParentForm_Accepting(object sender, CancelEventArgs e)
        {
            // Any result other than LetterConfigurationIsValid cancels acceptance, so every other
            // validity value keeps the window open.
            e.Cancel = _windowManager.IsLetterConfigurationValid() != LetterConfigurationValidityEnum.LetterConfigurationIsValid;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Detaching here stops the manager and the form from calling into this control
                // after it has been disposed.
                _windowManager.PropertyChanged -= WindowManager_PropertyChanged;
                if (_parentForm != null)
                {
                    _parentForm.Accepting -= ParentForm_Accepting;
                }
            }
            base.Dispose(disposing);
        }
    }
}

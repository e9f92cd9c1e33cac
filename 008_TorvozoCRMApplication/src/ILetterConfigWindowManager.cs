using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Holds the settings for automatic letter, label, e-mail and data export production, together
    /// with the defaults and the validity check used by the configuration window.
    /// </summary>
    internal interface ILetterConfigWindowManager : ISecondaryWindowManager
    {
        #region tempLetterPrinter
        /// <summary>
        /// Gets or sets the letter printer.
        /// </summary>
        string LetterPrinter { get; set; }
        #endregion

        #region tempProduceReservationLetter
        /// <summary>
        /// Gets or sets if a reservation letter has to be produced.
        /// </summary>
        bool ProduceReservationLetter { get; set; }
        #endregion

        #region tempReservationLetterProductionMode
        /// <summary>
        /// Gets or sets the reservation production mode.
        /// </summary>
        AutomaticLetterLabelProductionMode ReservationLetterProductionMode { get; set; }
        #endregion

        #region tempReservationLetterTemplate
        /// <summary>
        /// Gets or sets the reservation letter template.
        /// </summary>
        string ReservationLetterTemplate { get; set; }
        #endregion

        #region tempProduceNonconformityLetter
        /// <summary>
        /// Gets or sets if a non conformity letter has to be produced.
        /// </summary>
        bool ProduceNonconformityLetter { get; set; }
        #endregion

        #region tempNonConformityLetterProductionMode
        /// <summary>
        /// Gets or sets the non conformity letter production mode.
        /// </summary>
        AutomaticLetterLabelProductionMode NonConformityLetterProductionMode
        {
            get;
            set;
        }
        #endregion

        #region tempProduceNonconformityLabel
        /// <summary>
        /// Gets or sets if a non conformity label has to be produced.
        /// </summary>
        bool ProduceNonconformityLabel { get; set; }
        #endregion

        #region tempNonConformityLabelProductionMode
        /// <summary>
        /// Gets or sets the non conformity label production mode.
        /// </summary>
        AutomaticLetterLabelProductionMode NonConformityLabelProductionMode
        {
            get;
            set;
        }
        #endregion

        #region tempNonconformityLetterTemplate
        /// <summary>
        /// Gets or sets the non conformity letter template.
        /// </summary>
        string NonconformityLetterTemplate { get; set; }
        #endregion

        #region tempProduceNonconformityMail
        /// <summary>
        /// Gets or sets if a non conformity mail has to be produced.
        /// </summary>
        bool ProduceNonconformityMail { get; set; }

        #endregion

        #region tempNonconformityMailProductionMode
        /// <summary>
        /// Gets or sets the non conformity mail production mode.
        /// </summary>
        AutomaticLetterLabelProductionMode NonconformityMailProductionMode { get; set; }
        #endregion

        #region tempNonconformityMailTemplate
        /// <summary>
        /// Gets or sets the non conformity mail template.
        /// </summary>
        string NonconformityMailTemplate { get; set; }

        #endregion
        #region tempNonconformityMailSubject
        /// <summary>
        /// Gets or sets the non conformity mail subject.
        /// </summary>
        string NonconformityMailSubject { get; set; }
        #endregion

        #region tempLabelPrinter
        /// <summary>
        /// Gets or sets the label printer.
        /// </summary>
        string LabelPrinter { get; set; }
        #endregion

        #region tempProduceLabel
        /// <summary>
        /// Gets or sets if a label has to be produced.
        /// </summary>
        bool ProduceLabel { get; set; }
        #endregion

        #region tempLabelProductionMode
        /// <summary>
        /// Gets or sets the label production mode.
        /// </summary>
        AutomaticLetterLabelProductionMode LabelProductionMode
        {
            get;
            set;
        }
        #endregion

        #region tempLabelTemplate
        /// <summary>
        /// Gets or sets the label template.
        /// </summary>
        string LabelTemplate { get; set; }
        #endregion

        #region tempProduceReservationMail
        /// <summary>
        /// Gets or sets if a reservation mail has to be produced.
        /// </summary>
        bool ProduceReservationMail { get; set; }
        #endregion

        #region tempReservationMailProductionMode
        /// <summary>
        /// Gets or sets the reservation mail production mode.
        /// </summary>
        AutomaticLetterLabelProductionMode ReservationMailProductionMode { get; set; }
        #endregion

        #region tempReservationMailTemplate
        /// <summary>
        /// Gets or sets the reservation mail template.
        /// </summary>
        string ReservationMailTemplate { get; set; }
        #endregion

        #region tempReservationMailSubject
        /// <summary>
        /// Gets or sets the reservation mail Subject.
        /// </summary>
        string ReservationMailSubject { get; set; }
        #endregion

        #region ProduceDataExport
        /// <summary>
        /// Gets or sets if DataExport files has to be produced.
        /// </summary>
        bool ProduceDataExport { get; set; }
        #endregion

        #region DataExportProductionMode
        /// <summary>
        /// Gets or sets the DataExport files production mode.
        /// </summary>
        AutomaticDataExportProductionMode DataExportProductionMode { get; set; }
        #endregion

        #region FilePathDataExport
        /// <summary>
        /// Gets or sets the data export path.
        /// </summary>
        string FilePathDataExport { get; set; }
        #endregion

        #region enabledControls
        /// <summary>
        /// Gets or sets the enabled controls.
        /// </summary>
        Controls4LetterConfigurationWindowEnum EnabledControls { get; set; }
        #endregion

        #region tempProduceIssuingReport

        /// <summary>
        /// Gets or sets if an issuing report has to be produced.
        /// </summary>
        bool ProduceIssuingReport { get; set; }
        #endregion
        #region Methods

        /// <summary>
        /// Determines if the setted parameters are valid.
        /// </summary>
        LetterConfigurationValidityEnum IsLetterConfigurationValid();

        /// <summary>
        /// Each of these returns the default template for one producible item, for use when no
        /// template has been chosen.
        /// </summary>
        string GetReservationLetterDefaultTemplate();
        string GetLabelDefaultTemplate();
        string GetNonConformityLetterDefaultTemplate();
        string GetReservationMailDefaultTemplate();
        string GetNonconformityMailDefaultTemplate();
        #endregion
    }
}

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Labels/letters producible.
    /// </summary>
    enum LetterLabelProducible
    {
        /// <summary>
        /// Delivery letter
        /// </summary>
        DeliveryLetter,
        /// <summary>
        /// Delivery mail
        /// </summary>
        DeliveryMail,
        /// <summary>
        /// No conformity letter
        /// </summary>
        NoConformityLetter,
        /// <summary>
        /// No conformity mail
        /// </summary>
        NoConformityMail,
        /// <summary>
        /// Labels
        /// </summary>
        Labels
    }

    /// <summary>
    /// Correctness of letter configuration
    /// </summary>
    public enum LetterConfigurationValidityEnum
    {
        /// <summary>
        /// The letter configuration is valid.
        /// </summary>
        LetterConfigurationIsValid,
        /// <summary>
        /// The letter printer is not valid.
        /// </summary>
        LetterPrinterIsNotValid,
        /// <summary>
        /// The reservation letter template is not valid.
        /// </summary>
        ReservationLetterTemplateIsNotValid,
        /// <summary>
        /// The nonconformity letter template is not valid.
        /// </summary>
        NonconformityLetterTemplateIsNotValid,
        /// <summary>
        /// The nonconformity mail template is not valid.
        /// </summary>
        NonconformityMailTemplateIsNotValid,
        /// <summary>
        /// The label printer is not valid.
        /// </summary>
        LabelPrinterIsNotValid,
        /// <summary>
        /// The label template is not valid.
        /// </summary>
        LabelTemplateIsNotValid,
        /// <summary>
        /// The reservation mail template is not valid.
        /// </summary>
        ReservationMailTemplateIsNotValid,
        /// <summary>
        /// The data export file path is not valid.
        /// </summary>
        FilePathDataExportIsNotValid
    }

    /// <summary>
    /// Mode of production.
    /// </summary>
    public enum AutomaticLetterLabelProductionMode
    {
        /// <summary>
        /// Like print delay ticket
        /// </summary>
        AfterEachReservation = 0,
        /// <summary>
        /// Like print series.
        /// </summary>
        AtTheEndOfTheBatch = 1,
        /// <summary>
        /// Depends on card conformity checking.
        /// </summary>
        AtConformityChecking = 2
    }

    /// <summary>
    /// Data export File mode of production
    /// </summary>
    public enum AutomaticDataExportProductionMode
    {
        /// <summary>
        /// Data export file per day
        /// </summary>
        OneFilePerDay = 0,
        /// <summary>
        /// One file per day and batch
        /// </summary>
        OneFilePerDayAndBatch = 1
    }
}

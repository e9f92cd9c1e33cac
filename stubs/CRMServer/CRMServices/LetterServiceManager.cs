// Stand-in of the CRM server (Torvozo.CRMServices): the letter, label, mail and export configuration
// of the cash desk. The configuration is kept in memory; validation checks that the printers are
// known (the [Printers] section of CRMServer.ini), that the templates of the produced documents are
// files that exist and that the export folder exists. Default templates come from [LetterTemplates].
using System.IO;
using System.Linq;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    public class LetterConfigurationView
    {
        public string LetterPrinter { get; set; }
        public bool ProduceReservationLetter { get; set; }
        public AutomaticLetterLabelProductionModeEnum ReservationLetterProductionMode { get; set; }
        public string ReservationLetterTemplate { get; set; }
        public bool ProduceNonconformityLetter { get; set; }
        public AutomaticLetterLabelProductionModeEnum NonConformityLetterProductionMode { get; set; }
        public bool ProduceNonconformityLabel { get; set; }
        public AutomaticLetterLabelProductionModeEnum NonConformityLabelProductionMode { get; set; }
        public string NonconformityLetterTemplate { get; set; }
        public string LabelPrinter { get; set; }
        public bool ProduceLabel { get; set; }
        public AutomaticLetterLabelProductionModeEnum LabelProductionMode { get; set; }
        public string LabelTemplate { get; set; }
        public bool ProduceReservationMail { get; set; }
        public AutomaticLetterLabelProductionModeEnum ReservationMailProductionMode { get; set; }
        public string ReservationMailTemplate { get; set; }
        public string ReservationMailSubject { get; set; }
        public bool ProduceNonConformityMail { get; set; }
        public AutomaticLetterLabelProductionModeEnum NonConformityMailProductionMode { get; set; }
        public string NonConformityMailTemplate { get; set; }
        public string NonConformityMailSubject { get; set; }
        public bool ProduceDataExport { get; set; }
        public AutomaticDataExportProductionModeEnum DataExportProductionMode { get; set; }
        public string FilePathDataExport { get; set; }
        public bool ProduceIssuingReport { get; set; }
    }

    public class LetterConfigurationValidationView
    {
        public LetterConfigurationValidationView(LetterConfigurationValidationValueEnum value, string message)
        {
            Value = value;
            Message = message;
        }

        public LetterConfigurationValidationValueEnum Value { get; private set; }
        public string Message { get; private set; }
    }

    public class LetterServiceManager
    {
        public static readonly LetterServiceManager MyInstance = new LetterServiceManager();

        private readonly LetterConfigurationView _configuration = new LetterConfigurationView();

        /// <summary>The cash desk's configuration (the same instance each time).</summary>
        public LetterConfigurationView GetLetterConfiguration()
        {
            return _configuration;
        }

        public AttributeTypeView[] GetLetterConfigurationDefaultTemplates()
        {
            return ServerData.Section("LetterTemplates").Select(l => (AttributeTypeView)new StringAttributeTypeView(l.Key, l.Key, Path.Combine(ServerData.RuntimeFolder, l.Value))).ToArray();
        }

        private static bool IsPrinter(string name)
        {
            return !string.IsNullOrEmpty(name) && ServerData.Section("Printers").Any(p => p.Key == name);
        }

        public LetterConfigurationValidationView ValidateLetterConfiguration(LetterConfigurationView configuration)
        {
            if ((configuration.ProduceReservationLetter || configuration.ProduceNonconformityLetter) && !IsPrinter(configuration.LetterPrinter))
            {
                return new LetterConfigurationValidationView(LetterConfigurationValidationValueEnum.LetterPrinterIsNotValid, "Unknown letter printer: " + configuration.LetterPrinter);
            }
            if (configuration.ProduceReservationLetter && !File.Exists(configuration.ReservationLetterTemplate ?? ""))
            {
                return new LetterConfigurationValidationView(LetterConfigurationValidationValueEnum.ReservationLetterTemplateIsNotValid, "No reservation letter template: " + configuration.ReservationLetterTemplate);
            }
            if (configuration.ProduceNonconformityLetter && !File.Exists(configuration.NonconformityLetterTemplate ?? ""))
            {
                return new LetterConfigurationValidationView(LetterConfigurationValidationValueEnum.NonconformityLetterTemplateIsNotValid, "No non-conformity letter template: " + configuration.NonconformityLetterTemplate);
            }
            if ((configuration.ProduceLabel || configuration.ProduceNonconformityLabel) && !IsPrinter(configuration.LabelPrinter))
            {
                return new LetterConfigurationValidationView(LetterConfigurationValidationValueEnum.LabelPrinterIsNotValid, "Unknown label printer: " + configuration.LabelPrinter);
            }
            if (configuration.ProduceLabel && !File.Exists(configuration.LabelTemplate ?? ""))
            {
                return new LetterConfigurationValidationView(LetterConfigurationValidationValueEnum.LabelTemplateIsNotValid, "No label template: " + configuration.LabelTemplate);
            }
            if (configuration.ProduceReservationMail && !File.Exists(configuration.ReservationMailTemplate ?? ""))
            {
                return new LetterConfigurationValidationView(LetterConfigurationValidationValueEnum.ReservationMailTemplateIsNotValid, "No reservation mail template: " + configuration.ReservationMailTemplate);
            }
            if (configuration.ProduceNonConformityMail && !File.Exists(configuration.NonConformityMailTemplate ?? ""))
            {
                return new LetterConfigurationValidationView(LetterConfigurationValidationValueEnum.NonconformityMailTemplateIsNotValid, "No non-conformity mail template: " + configuration.NonConformityMailTemplate);
            }
            if (configuration.ProduceDataExport && !Directory.Exists(configuration.FilePathDataExport ?? ""))
            {
                return new LetterConfigurationValidationView(LetterConfigurationValidationValueEnum.FilePathDataExportIsNotValid, "No export folder: " + configuration.FilePathDataExport);
            }
            return new LetterConfigurationValidationView(LetterConfigurationValidationValueEnum.OK, null);
        }
    }
}

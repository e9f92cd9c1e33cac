/*
 * Adapts a LetterConfigurationView to the letter configuration window's properties and writes the
 * edited values back for validation. The constructor copies each setting from the view,
 * translating the service-side production mode enums into the window's enums, and loads the
 * default templates once. IsLetterConfigurationValid snapshots the view's public properties by
 * reflection, writes the window values into the view, and asks LetterServiceManager to validate
 * it. If validation fails, it restores the snapshot and reports the failure. OnPropertyChanged
 * keeps the data export controls' enabled flag in step with ProduceDataExport, and the
 * default-template getters search the cached templates by id.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.General;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using Torvozo.UberPresenter;

using TorvoZo.Resources;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
	/// <summary>
	/// <para>Work interface that LetterConfigurationWindow depends on</para>
	/// </summary>
	public class LetterConfigurationWindowManager : LetterConfigWindowManager
	{
		/// <summary>
		/// Each value's integer is the text number passed to GetLocalizedText within
		/// _cLocalizationDomain.
		/// </summary>
		private enum LocalizationEnum
		{
			TitleText = 0,
			DefinitionText = 1,
			ProfileLocal = 2,
		}

		#region Attributes

		/// <summary>
		/// One localization domain serves all three LocalizationEnum texts.
		/// </summary>
		private const int _cLocalizationDomain = 26;

		/// <summary>
		/// Template ids compared with AttributeTypeView.Id in GetDefaultTemplate; each public
		/// default-template getter uses exactly one of them.
		/// </summary>
		private const string _cRLetterId = "RLetter";
		private const string _cLabelId = "Label";
		private const string _cRMailId = "RMail";
		private const string _cNCLetterId = "NCLetter";
		private const string _cNCMailId = "NCMail";

		private LetterConfigurationView _letterConfiguration;
		/// <summary>
		/// Stays null when the constructor gets a null view, so every default-template getter then
		/// returns an empty string.
		/// </summary>
		private AttributeTypeView[] _templates = null;

		#endregion

		/// <summary>
		/// Looks up a text in the resource file named by MyLocalization.MdbFileName, using the
		/// fixed domain and the enum value as the text number.
		/// </summary>
		private static string FindMessage(LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
		}

		/// <summary>
		/// Field initializers run before the constructor body, so this icon and the 32x32 image
		/// exist when they are assigned to TitleIcon and DefinitionImage; Dispose releases both.
		/// </summary>
		private Icon _defaultIcon = ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.LetterLabel-Configuration");
		private Image _defaultImage = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.LetterLabel-Configuration", 32, 32);

		public LetterConfigurationWindowManager(LetterConfigurationView letterConfiguration)
		{
			// Touch screen extension is on when no right is returned or the right's Value is true;
			// only an explicit false turns it off.
			ValidationView touchScreenRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
			UseTouchScreenExtension = (touchScreenRight == null || touchScreenRight.Value);

			TitleIcon = _defaultIcon;
			TitleText = FindMessage(LocalizationEnum.TitleText);

			// The header stays empty for a null view and is replaced by the ProfileLocal text once
			// a view is supplied.
			ControlHeader = string.Empty;
			DefinitionText = FindMessage(LocalizationEnum.DefinitionText);
			DefinitionImage = _defaultImage;

			this._letterConfiguration = letterConfiguration;

			if (_letterConfiguration != null)
			{
				ControlHeader = FindMessage(LocalizationEnum.ProfileLocal);

				LetterPrinter = _letterConfiguration.LetterPrinter;

				ProduceReservationLetter = _letterConfiguration.ProduceReservationLetter;
				// Each switch maps only the modes that setting supports here; any other source
				// value leaves the window property at its existing value.
				switch (_letterConfiguration.ReservationLetterProductionMode)
				{
					case AutomaticLetterLabelProductionModeEnum.AfterEachReservation:
						ReservationLetterProductionMode = AutomaticLetterLabelProductionMode.AfterEachReservation;
						break;

					case AutomaticLetterLabelProductionModeEnum.AtTheEndOfTheBatch:
						ReservationLetterProductionMode = AutomaticLetterLabelProductionMode.AtTheEndOfTheBatch;
						break;
				}
				ReservationLetterTemplate = _letterConfiguration.ReservationLetterTemplate;

				ProduceNonconformityLetter = _letterConfiguration.ProduceNonconformityLetter;
				switch (_letterConfiguration.NonConformityLetterProductionMode)
				{
					case AutomaticLetterLabelProductionModeEnum.AfterEachReservation:
						NonConformityLetterProductionMode = AutomaticLetterLabelProductionMode.AfterEachReservation;
						break;

					case AutomaticLetterLabelProductionModeEnum.AtTheEndOfTheBatch:
						NonConformityLetterProductionMode = AutomaticLetterLabelProductionMode.AtTheEndOfTheBatch;
						break;

					case AutomaticLetterLabelProductionModeEnum.AtConformityChecking:
						NonConformityLetterProductionMode = AutomaticLetterLabelProductionMode.AtConformityChecking;
						break;
				}
				ProduceNonconformityLabel = _letterConfiguration.ProduceNonconformityLabel;
				// The nonconformity label maps only AtConformityChecking, and the reservation mail
				// below maps only AfterEachReservation.
				if (_letterConfiguration.NonConformityLabelProductionMode == AutomaticLetterLabelProductionModeEnum.AtConformityChecking)
				{
					NonConformityLabelProductionMode = AutomaticLetterLabelProductionMode.AtConformityChecking;
				}

				NonconformityLetterTemplate = _letterConfiguration.NonconformityLetterTemplate;

				LabelPrinter = _letterConfiguration.LabelPrinter;

				ProduceLabel = _letterConfiguration.ProduceLabel;
				switch (_letterConfiguration.LabelProductionMode)
				{
					case AutomaticLetterLabelProductionModeEnum.AfterEachReservation:
						LabelProductionMode = AutomaticLetterLabelProductionMode.AfterEachReservation;
						break;

					case AutomaticLetterLabelProductionModeEnum.AtTheEndOfTheBatch:
						LabelProductionMode = AutomaticLetterLabelProductionMode.AtTheEndOfTheBatch;
						break;
				}
				LabelTemplate = _letterConfiguration.LabelTemplate;

				ProduceReservationMail = _letterConfiguration.ProduceReservationMail;
				if (_letterConfiguration.ReservationMailProductionMode == AutomaticLetterLabelProductionModeEnum.AfterEachReservation)
				{
					ReservationMailProductionMode = AutomaticLetterLabelProductionMode.AfterEachReservation;
				}
				ReservationMailTemplate = _letterConfiguration.ReservationMailTemplate;
				ReservationMailSubject = _letterConfiguration.ReservationMailSubject;

				ProduceNonconformityMail = _letterConfiguration.ProduceNonConformityMail;
				switch (_letterConfiguration.NonConformityMailProductionMode)
				{
					case AutomaticLetterLabelProductionModeEnum.AfterEachReservation:
						NonconformityMailProductionMode = AutomaticLetterLabelProductionMode.AfterEachReservation;
						break;

					case AutomaticLetterLabelProductionModeEnum.AtConformityChecking:
						NonconformityMailProductionMode = AutomaticLetterLabelProductionMode.AtConformityChecking;
						break;
				}
				NonconformityMailTemplate = _letterConfiguration.NonConformityMailTemplate;
				NonconformityMailSubject = _letterConfiguration.NonConformityMailSubject;

				// The flag is OR-ed in directly; when ProduceDataExport is false the enabled flags
				// are left as they were.
				if (_letterConfiguration.ProduceDataExport)
				{
					EnabledControls |= Controls4LetterConfigurationWindowEnum.AutomaticDataExportProduction;
				}
				ProduceDataExport = _letterConfiguration.ProduceDataExport;

				switch (_letterConfiguration.DataExportProductionMode)
				{
					case AutomaticDataExportProductionModeEnum.OneFilePerDay:
						DataExportProductionMode = AutomaticDataExportProductionMode.OneFilePerDay;
						break;

					case AutomaticDataExportProductionModeEnum.OneFilePerDayAndBatch:
						DataExportProductionMode = AutomaticDataExportProductionMode.OneFilePerDayAndBatch;
						break;
				}
				FilePathDataExport = _letterConfiguration.FilePathDataExport;
				ProduceIssuingReport = _letterConfiguration.ProduceIssuingReport;

				// Templates are fetched once, only when a view exists, and reused by every
				// default-template getter.
				_templates = LetterServiceManager.MyInstance.GetLetterConfigurationDefaultTemplates();
			}

			// The dialog result starts as Cancel; among the code here, only the failing validation
			// path sets it again, also to Cancel.
			DialogResult = DialogResult.Cancel;
		}



		#region Dispose

		/// <summary>
		/// Releases the icon and image loaded in the field initializers, only on an explicit
		/// dispose, before the base class disposes.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// Make specific disposal actions here
				if (_defaultIcon != null)
				{
					_defaultIcon.Dispose();
				}
				if (_defaultImage != null)
				{
					_defaultImage.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion


		/// <summary>
		/// Runs after the base handling so the enabled flags are updated after each property change
		/// notification.
		/// </summary>
		protected override void OnPropertyChanged(PropertyChangedEventArgs e)
		{
			base.OnPropertyChanged(e);

			#region Enabled / disabled controls

			// Handling the "ProduceDataExport" property correctly
			if (e.PropertyName == "ProduceDataExport")
			{
				// Sets or clears only the AutomaticDataExportProduction bit; for example, turning
				// ProduceDataExport off clears that bit and keeps every other enabled control.
				EnabledControls = (ProduceDataExport) ? (EnabledControls | Controls4LetterConfigurationWindowEnum.AutomaticDataExportProduction) : (EnabledControls & ~Controls4LetterConfigurationWindowEnum.AutomaticDataExportProduction);
			}

			#endregion
		}



		public override LetterConfigurationValidityEnum IsLetterConfigurationValid()
		{
			// The current cursor is kept so it can be put back after the wait cursor.
			Cursor myCurrentCursor = Cursor;
			Cursor = Cursors.WaitCursor;

			// Snapshot of every public instance property of the view, keyed by PropertyInfo, used
			// to undo the writes below if validation fails.
			var savedProperties = new System.Collections.Generic.Dictionary<System.Reflection.PropertyInfo, object>();
			var props = this._letterConfiguration.GetType().GetProperties(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance);
			if (props != null && props.Length > 0)
			{
				foreach (var prop in props)
				{
					savedProperties[prop] = prop.GetValue(this._letterConfiguration, null);
				}
			}

			// Only these printer, template, subject and produce settings are written back; the
			// production modes, DataExportProductionMode and ProduceIssuingReport are not copied
			// into the view here.
			_letterConfiguration.LetterPrinter = LetterPrinter;
			_letterConfiguration.ProduceReservationLetter = ProduceReservationLetter;
			_letterConfiguration.ReservationLetterTemplate = ReservationLetterTemplate;
			_letterConfiguration.ProduceReservationMail = ProduceReservationMail;
			_letterConfiguration.ReservationMailTemplate = ReservationMailTemplate;
			_letterConfiguration.ReservationMailSubject = ReservationMailSubject;
			_letterConfiguration.ProduceNonconformityLetter = ProduceNonconformityLetter;
			_letterConfiguration.NonconformityLetterTemplate = NonconformityLetterTemplate;
			_letterConfiguration.ProduceNonconformityLabel = ProduceNonconformityLabel;
			_letterConfiguration.ProduceNonConformityMail = ProduceNonconformityMail;
			_letterConfiguration.NonConformityMailTemplate = NonconformityMailTemplate;
			_letterConfiguration.NonConformityMailSubject = NonconformityMailSubject;
			_letterConfiguration.LabelPrinter = LabelPrinter;
			_letterConfiguration.ProduceLabel = ProduceLabel;
			_letterConfiguration.LabelTemplate = LabelTemplate;
			_letterConfiguration.ProduceDataExport = ProduceDataExport;
			_letterConfiguration.FilePathDataExport = FilePathDataExport;

			// Validation runs against the view itself, so it already holds the window's values at
			// this point.
			LetterConfigurationValidationView validation = LetterServiceManager.MyInstance.ValidateLetterConfiguration(_letterConfiguration);

			// A null result or an OK value skips the restore, so the new values stay on the view.
			if (validation != null && validation.Value != LetterConfigurationValidationValueEnum.OK)
			{
				// if letter configuration is invalid then properties are restored
				if (props != null && props.Length > 0)
				{
					foreach (var prop in props)
					{
						// Read-only properties are skipped, so only writable ones return to their
						// state from before this call.
						if (prop.CanWrite)
						{
							prop.SetValue(this._letterConfiguration, savedProperties[prop], null);
						}
					}
				}

				DialogResult = DialogResult.Cancel;

				// The warning box appears only when the service supplies a message; the cursor is
				// set to default while the box is shown and restored afterwards.
				if (!string.IsNullOrEmpty(validation.Message))
				{
					StandardMessageBoxEventArgs standardMessageBoxEventArgs = HelperClass.GetStandardMessageBoxEventArgs(validation.Message, string.Empty);
					standardMessageBoxEventArgs.Parameters.StandardMessageBoxIcon = StandardMessageBoxIcon.Warning;
					standardMessageBoxEventArgs.Parameters.StandardMessageBoxButtons = StandardMessageBoxButtons.Ok;

					Cursor = Cursors.Default;
					PresentationLayerHelper.ShowStandardMessageBox(this, standardMessageBoxEventArgs);

					Cursor = myCurrentCursor;
				}

				// Each listed service failure maps to the window failure value of the same name.
				switch (validation.Value)
				{
					case LetterConfigurationValidationValueEnum.LetterPrinterIsNotValid:
						return LetterConfigurationValidityEnum.LetterPrinterIsNotValid;

					case LetterConfigurationValidationValueEnum.ReservationLetterTemplateIsNotValid:
						return LetterConfigurationValidityEnum.ReservationLetterTemplateIsNotValid;

					case LetterConfigurationValidationValueEnum.NonconformityLetterTemplateIsNotValid:
						return LetterConfigurationValidityEnum.NonconformityLetterTemplateIsNotValid;

					case LetterConfigurationValidationValueEnum.LabelPrinterIsNotValid:
						return LetterConfigurationValidityEnum.LabelPrinterIsNotValid;

					case LetterConfigurationValidationValueEnum.LabelTemplateIsNotValid:
						return LetterConfigurationValidityEnum.LabelTemplateIsNotValid;

					case LetterConfigurationValidationValueEnum.ReservationMailTemplateIsNotValid:
						return LetterConfigurationValidityEnum.ReservationMailTemplateIsNotValid;

					case LetterConfigurationValidationValueEnum.NonconformityMailTemplateIsNotValid:
						return LetterConfigurationValidityEnum.NonconformityMailTemplateIsNotValid;

					case LetterConfigurationValidationValueEnum.FilePathDataExportIsNotValid:
						return LetterConfigurationValidityEnum.FilePathDataExportIsNotValid;

					default:
						return LetterConfigurationValidityEnum.LetterConfigurationIsValid;
				}
			}

			// Success path: the cursor is restored and the view keeps the values written above.
			Cursor = myCurrentCursor;

			return LetterConfigurationValidityEnum.LetterConfigurationIsValid;
		}



		#region Default templates

		/// <summary>
		/// Default template for the reservation letter, found under the "RLetter" id.
		/// </summary>
		public override string GetReservationLetterDefaultTemplate()
		{
			return GetDefaultTemplate(_cRLetterId);
		}



		/// <summary>
		/// Default template for the label, found under the "Label" id.
		/// </summary>
		public override string GetLabelDefaultTemplate()
		{
			return GetDefaultTemplate(_cLabelId);
		}



		/// <summary>
		/// Default template for the reservation mail, found under the "RMail" id.
		/// </summary>
		public override string GetReservationMailDefaultTemplate()
		{
			return GetDefaultTemplate(_cRMailId);
		}



		/// <summary>
		/// Default template for the nonconformity letter, found under the "NCLetter" id.
		/// </summary>
		public override string GetNonConformityLetterDefaultTemplate()
		{
			return GetDefaultTemplate(_cNCLetterId);
		}



		/// <summary>
		/// Default template for the nonconformity mail, found under the "NCMail" id.
		/// </summary>
		public override string GetNonconformityMailDefaultTemplate()
		{
			return GetDefaultTemplate(_cNCMailId);
		}



		/// <summary>
		/// Returns the DefaultValue text of the first StringAttributeTypeView whose Id equals
		/// templateId. For example, "Label" matching a string entry with a null DefaultValue gives
		/// an empty string. An empty or null cache, or no match, also gives an empty string.
		/// </summary>
		private string GetDefaultTemplate(string templateId)
		{
			if (_templates != null && _templates.Length > 0)
			{
				foreach (AttributeTypeView attributeTypeView in _templates)
				{
					if (attributeTypeView is StringAttributeTypeView && attributeTypeView.Id == templateId)
					{
						StringAttributeTypeView stringAttributeTypeView = (StringAttributeTypeView)attributeTypeView;
						return (stringAttributeTypeView.DefaultValue == null) ? String.Empty : stringAttributeTypeView.DefaultValue.ToString();
					}
				}
			}
			return string.Empty;
		}

		#endregion
	}
}

/*
 * Holds the settings edited in the letter configuration window: printers, templates, mail
 * subjects, produce flags and production modes for reservation and nonconformity letters, labels
 * and mails, plus a data export path and an issuing report flag. Every property follows one
 * pattern: reading or writing after disposal throws ObjectDisposedException, and a write that
 * changes the value stores it and raises a property-changed notification carrying the property's
 * name. The validity check and the default-template getters give fixed answers here and are
 * virtual, so derived managers can supply real ones. The constructor only sets the window size, so
 * every value starts from its field initializer.
 */
using System.Drawing;
using System.Windows.Forms;
using ADB = Torvozo.Application;
using PLH = Torvozo.PresentationLayer.PresentationLayerHelper;
using SD = TorvoZo;
using Cds = Torvozo.CRMServices;
using SDSubService = Torvozo.Services;
using Torvozo.Internationalization;

namespace Torvozo.CRMApplication
{
	/// <summary>
	/// This manager is the one used for the letter configuration window.
	/// </summary>
	public class LetterConfigWindowManager : SD.Windows.Forms.SecondaryWindowManager, ILetterConfigWindowManager
	{
		/// <summary>
		/// Printer, template and subject strings start as empty strings rather than null, so
		/// readers get "" until a caller assigns a value.
		/// </summary>
		private string _letterPrinter = string.Empty;
		private bool _produceReservationLetter = false;
		private string _reservationLetterTemplate = string.Empty;
		/// <summary>
		/// No initializer, so this mode starts at the enum's zero value, unlike the nonconformity
		/// letter and label modes and the label mode, which start at AtConformityChecking.
		/// </summary>
		private AutomaticLetterLabelProductionMode _reservationLetterProductionMode;
		private bool _produceNonconformityLetter = false;
		private AutomaticLetterLabelProductionMode _nonConformityLetterProductionMode = AutomaticLetterLabelProductionMode.AtConformityChecking;
		private bool _produceNonconformityLabel = false;
		private AutomaticLetterLabelProductionMode _nonConformityLabelProductionMode = AutomaticLetterLabelProductionMode.AtConformityChecking;
		private string _nonconformityLetterTemplate = string.Empty;
		private bool _produceNonconformityMail = false;
		/// <summary>
		/// Also left at the enum's zero value, as is the reservation mail mode further down.
		/// </summary>
		private AutomaticLetterLabelProductionMode _nonconformityMailProductionMode;
		private string _nonconformityMailTemplate = string.Empty;
		private string _nonconformityMailSubject = string.Empty;
		private string _labelPrinter = string.Empty;
		private bool _produceLabel = false;
		private AutomaticLetterLabelProductionMode _labelProductionMode = AutomaticLetterLabelProductionMode.AtConformityChecking;
		private string _labelTemplate = string.Empty;
		private bool _produceReservationMail = false;
		private AutomaticLetterLabelProductionMode _reservationMailProductionMode;
		private string _reservationMailTemplate = string.Empty;
		private string _reservationMailSubject = string.Empty;
		private bool _produceDataExport = false;
		/// <summary>
		/// Uses its own AutomaticDataExportProductionMode type rather than the letter and label
		/// mode enum, and starts at that type's zero value.
		/// </summary>
		private AutomaticDataExportProductionMode _dataExportProductionMode;
		private string _filePathDataExport = string.Empty;
		private bool _produceIssuingReport = false;
		/// <summary>
		/// Starts at None; like every other setting it is only changed through its property, which
		/// announces the change.
		/// </summary>
		private Controls4LetterConfigurationWindowEnum _enabledControls = Controls4LetterConfigurationWindowEnum.None;

		public LetterConfigWindowManager()
			: base()
		{
			Size = PLH.cSecondaryWindowBigSize; // size that offers a good overall view (bigger would not fit on a laptop)
		}

		/// <summary>
		/// Pattern shared by every property below: the getter refuses access once disposed, and the
		/// setter compares the new value with the current one before storing it.
		/// </summary>
		public virtual string LetterPrinter
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _letterPrinter;
			}
			set
			{
				// The disposal check comes first, so a disposed manager throws even when the
				// assigned value equals the stored one.
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != LetterPrinter)
				{
					// Strings compare by value with !=. Example: with the field at "", assigning
					// "" does nothing, assigning "P1" stores it and raises one notification, and
					// assigning "P1" again raises none; assigning null over "" counts as a change
					// and stores null.
					_letterPrinter = value;
					// The name string passed here must match the property name exactly, since it
					// is the only thing telling listeners which setting changed.
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("LetterPrinter"));
				}
			}
		}

		/// <summary>
		/// The setter reads the old value through the virtual getter, so an override of the getter
		/// also changes what counts as a change here.
		/// </summary>
		public virtual bool ProduceReservationLetter
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _produceReservationLetter;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != ProduceReservationLetter)
				{
					// Stored before the notification, so a listener that reads the property during
					// the event already sees the new value.
					_produceReservationLetter = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("ProduceReservationLetter"));
				}
			}
		}

		/// <summary>
		/// Not virtual, like every production mode property and the nonconformity letter flag,
		/// label flag and letter template; derived managers can override only the properties marked
		/// virtual.
		/// </summary>
		public AutomaticLetterLabelProductionMode ReservationLetterProductionMode
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _reservationLetterProductionMode;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != ReservationLetterProductionMode)
				{
					// Enum values compare with !=, so two successive assignments of the same new
					// mode raise a single notification.
					_reservationLetterProductionMode = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("ReservationLetterProductionMode"));
				}
			}
		}

		/// <summary>
		/// Starts empty, the same value GetReservationLetterDefaultTemplate returns in this class.
		/// </summary>
		public virtual string ReservationLetterTemplate
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _reservationLetterTemplate;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != ReservationLetterTemplate)
				{
					_reservationLetterTemplate = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("ReservationLetterTemplate"));
				}
			}
		}

		/// <summary>
		/// The nonconformity letter, label and mail each have their own produce flag and production
		/// mode, so enabling one leaves the others untouched.
		/// </summary>
		public bool ProduceNonconformityLetter
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _produceNonconformityLetter;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != ProduceNonconformityLetter)
				{
					_produceNonconformityLetter = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("ProduceNonconformityLetter"));
				}
			}
		}

		/// <summary>
		/// Starts at AtConformityChecking from its field initializer, as do the nonconformity label
		/// mode and the label mode.
		/// </summary>
		public AutomaticLetterLabelProductionMode NonConformityLetterProductionMode
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _nonConformityLetterProductionMode;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != NonConformityLetterProductionMode)
				{
					_nonConformityLetterProductionMode = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("NonConformityLetterProductionMode"));
				}
			}
		}

		public bool ProduceNonconformityLabel
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _produceNonconformityLabel;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != ProduceNonconformityLabel)
				{
					_produceNonconformityLabel = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("ProduceNonconformityLabel"));
				}
			}
		}

		public AutomaticLetterLabelProductionMode NonConformityLabelProductionMode
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _nonConformityLabelProductionMode;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != NonConformityLabelProductionMode)
				{
					_nonConformityLabelProductionMode = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("NonConformityLabelProductionMode"));
				}
			}
		}

		/// <summary>
		/// The spelling differs from NonConformityLetterProductionMode (Nonconformity versus
		/// NonConformity); the notification uses this property's own spelling.
		/// </summary>
		public string NonconformityLetterTemplate
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _nonconformityLetterTemplate;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != NonconformityLetterTemplate)
				{
					_nonconformityLetterTemplate = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("NonconformityLetterTemplate"));
				}
			}
		}

		/// <summary>
		/// Each mail setting pairs a template with a separate subject string; both start empty and
		/// are stored apart from the letter templates.
		/// </summary>
		public virtual bool ProduceNonconformityMail
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _produceNonconformityMail;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != ProduceNonconformityMail)
				{
					_produceNonconformityMail = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("ProduceNonconformityMail"));
				}
			}
		}

		public AutomaticLetterLabelProductionMode NonconformityMailProductionMode
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _nonconformityMailProductionMode;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != NonconformityMailProductionMode)
				{
					_nonconformityMailProductionMode = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("NonconformityMailProductionMode"));
				}
			}
		}

		public virtual string NonconformityMailTemplate
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _nonconformityMailTemplate;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != NonconformityMailTemplate)
				{
					_nonconformityMailTemplate = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("NonconformityMailTemplate"));
				}
			}
		}

		/// <summary>
		/// The subject is kept as given; the setter does no trimming or length check, so any
		/// string, including null, is accepted.
		/// </summary>
		public virtual string NonconformityMailSubject
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _nonconformityMailSubject;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != NonconformityMailSubject)
				{
					_nonconformityMailSubject = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("NonconformityMailSubject"));
				}
			}
		}

		/// <summary>
		/// Kept apart from LetterPrinter, so letters and labels are configured with separate
		/// printer names.
		/// </summary>
		public virtual string LabelPrinter
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _labelPrinter;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != LabelPrinter)
				{
					_labelPrinter = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("LabelPrinter"));
				}
			}
		}

		/// <summary>
		/// A separate flag from ProduceNonconformityLabel, with its own LabelProductionMode and
		/// LabelTemplate.
		/// </summary>
		public virtual bool ProduceLabel
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _produceLabel;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != ProduceLabel)
				{
					_produceLabel = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("ProduceLabel"));
				}
			}
		}

		public AutomaticLetterLabelProductionMode LabelProductionMode
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _labelProductionMode;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != LabelProductionMode)
				{
					_labelProductionMode = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("LabelProductionMode"));
				}
			}
		}

		public virtual string LabelTemplate
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _labelTemplate;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != LabelTemplate)
				{
					_labelTemplate = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("LabelTemplate"));
				}
			}
		}

		/// <summary>
		/// The reservation mail has its own flag, mode, template and subject, independent of the
		/// reservation letter settings.
		/// </summary>
		public virtual bool ProduceReservationMail
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _produceReservationMail;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != ProduceReservationMail)
				{
					_produceReservationMail = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("ProduceReservationMail"));
				}
			}
		}

		public AutomaticLetterLabelProductionMode ReservationMailProductionMode
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _reservationMailProductionMode;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != ReservationMailProductionMode)
				{
					_reservationMailProductionMode = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("ReservationMailProductionMode"));
				}
			}
		}

		public virtual string ReservationMailTemplate
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _reservationMailTemplate;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != ReservationMailTemplate)
				{
					_reservationMailTemplate = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("ReservationMailTemplate"));
				}
			}
		}

		public virtual string ReservationMailSubject
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _reservationMailSubject;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != ReservationMailSubject)
				{
					_reservationMailSubject = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("ReservationMailSubject"));
				}
			}
		}

		/// <summary>
		/// The export flag, its mode and FilePathDataExport are stored independently; nothing here
		/// checks the path, so the flag can be true while the path is still empty.
		/// </summary>
		public virtual bool ProduceDataExport
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _produceDataExport;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != ProduceDataExport)
				{
					_produceDataExport = value;

					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("ProduceDataExport"));
				}
			}
		}
		
		public AutomaticDataExportProductionMode DataExportProductionMode
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _dataExportProductionMode;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != DataExportProductionMode)
				{
					_dataExportProductionMode = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("DataExportProductionMode"));
				}
			}
		}

		/// <summary>
		/// The path string is stored as given; it is not checked here for existence or format.
		/// </summary>
		public virtual string FilePathDataExport
		{
			get
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else
					return _filePathDataExport;
			}
			set
			{
				if (Disposed)
					throw new System.ObjectDisposedException(GetType().Name);
				else if (value != FilePathDataExport)
				{
					_filePathDataExport = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("FilePathDataExport"));
				}
			}
		}

		/// <summary>
		/// A single on/off setting with no mode, template or printer of its own.
		/// </summary>
		public virtual bool ProduceIssuingReport
		{
			get
			{
				if ( Disposed )
					throw new System.ObjectDisposedException( GetType().Name );
				else
					return _produceIssuingReport;
			}
			set
			{
				if ( Disposed )
					throw new System.ObjectDisposedException( GetType().Name );
				else if ( value != ProduceIssuingReport )
				{
					_produceIssuingReport = value;
					OnPropertyChanged( new System.ComponentModel.PropertyChangedEventArgs( "ProduceIssuingReport" ) );
				}
			}
		}

		/// <summary>
		/// Whatever value the caller assigns is stored as a whole; a change raises EnabledControls
		/// like the other settings.
		/// </summary>
		public virtual Controls4LetterConfigurationWindowEnum EnabledControls
		{
			get
			{
				if ( Disposed )
					throw new System.ObjectDisposedException( GetType().Name );
				else
					return _enabledControls;
			}
			set
			{
				if ( Disposed )
					throw new System.ObjectDisposedException( GetType().Name );
				else if ( value != EnabledControls )
				{
					_enabledControls = value;
					OnPropertyChanged( new System.ComponentModel.PropertyChangedEventArgs( "EnabledControls" ) );
				}
			}
		}

		/// <summary>
		/// Answers LetterConfigurationIsValid after the disposal check regardless of the stored
		/// settings, so an empty printer or template never fails here; overrides can add real
		/// checks.
		/// </summary>
		public virtual LetterConfigurationValidityEnum IsLetterConfigurationValid()
		{
			if ( Disposed )
				throw new System.ObjectDisposedException( GetType().Name );
			else
				return LetterConfigurationValidityEnum.LetterConfigurationIsValid;
		}

		/// <summary>
		/// Like the other four default-template getters, this returns an empty string after the
		/// disposal check; overrides can supply real text.
		/// </summary>
		public virtual string GetReservationLetterDefaultTemplate()
		{
			if (Disposed)
				throw new System.ObjectDisposedException(GetType().Name);
			else
				return string.Empty;
		}

		public virtual string GetLabelDefaultTemplate()
		{
			if (Disposed)
				throw new System.ObjectDisposedException(GetType().Name);
			else
				return string.Empty;
		}

		public virtual string GetNonConformityLetterDefaultTemplate()
		{
			if (Disposed)
				throw new System.ObjectDisposedException(GetType().Name);
			else
				return string.Empty;
		}

		public virtual string GetReservationMailDefaultTemplate()
		{
			if (Disposed)
				throw new System.ObjectDisposedException(GetType().Name);
			else
				return string.Empty;
		}

		/// <summary>
		/// None of the five default-template getters reads the current template properties, so
		/// their results do not depend on what the user has set.
		/// </summary>
		public virtual string GetNonconformityMailDefaultTemplate()
		{
			if (Disposed)
				throw new System.ObjectDisposedException(GetType().Name);
			else
				return string.Empty;
		}
	}
}

/*
 * Order pad window that, after the user confirms a selection, may use the chosen order as a model
 * for mass orders. FinishProcess first takes the base result; if a captured order exists its id is
 * recorded, otherwise a single selected order the user may edit leads to a choice between simple
 * and mass editing. Choosing mass editing validates the order, asks for B2C customers, creates
 * mass orders for them through the order service, stores their ids and shows any error report.
 * Callers read CapturingOrderId or MassOrderIds afterward.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using Cds = Torvozo.CRMServices;
using Torvozo.Application;
using Torvozo.Internationalization;
using SD = TorvoZo;
using SDControl = TorvoZo.Windows.Forms;
using TorvoZo.Resources;
using Services = Torvozo.Services;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;
using CrystalDecisions.CrystalReports.Engine;

namespace Torvozo.CRMApplication
{
	/// <summary>
	/// Basic object pad window manager for orders.
	/// </summary>
	public class OrderObjectPadWindowManager : BasicOrderObjectPadWindowManager
	{
		/// <summary>
		/// Localization domain used by FindMessage to pick this window's texts in the assembly's
		/// .mdb file.
		/// </summary>
		private const int _cLocalizationDomain = 23;

		/// <summary>
		/// Kept from the constructor for the service calls made in FinishProcess.
		/// </summary>
		private readonly Torvozo.Services.LoginView _login;
		/// <summary>
		/// Built on first read of HandledTypes and then reused.
		/// </summary>
		private SDControl.TypeDisplay[] _handledTypes = null;
		private bool _isMyTypeDisplayInitNeeded = true;
		SDControl.TypeDisplay _myTypeDisplay;
		/// <summary>
		/// Enum ordinals are the text numbers: MassOrderValidationHeader is 0 through
		/// MassOrderErrorReportDefinitionText at 5, so reordering members changes which text is
		/// fetched.
		/// </summary>
		private enum LocalizationEnum
		{
			MassOrderValidationHeader,
			SimpleOrderEdition,
			MassOrderEdition,
			SingularTextForActionChoice,
			GlossaryDefinitionForActionChoice,
			MassOrderErrorReportDefinitionText
		}

		/// <summary>
		/// Set only by FinishProcess when a captured order exists; stays null otherwise.
		/// </summary>
		private object _capturingOrderId = null;
		/// <summary>
		/// Set only after mass orders are created; null when none were.
		/// </summary>
		private object[] _massOrderIds = null;

		private static string FindMessage(LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
		}

		/// <summary>
		/// Chains with an unrestricted order limitation.
		/// </summary>
		public OrderObjectPadWindowManager(Torvozo.Services.LoginView login)
			: this(login, new Cds.OrderLimitationView(Cds.OrderLimitationEnum.Unrestricted))
		{
		}

		/// <summary>
		/// Chains with a limitation to the given B2C customer id.
		/// </summary>
		public OrderObjectPadWindowManager(Services.LoginView login, string b2cId, bool notUsed)
			: this(login, new Cds.OrderLimitationView(Cds.OrderLimitationEnum.B2CCustomer, b2cId))
		{
		}

		protected internal OrderObjectPadWindowManager(Torvozo.Services.LoginView login, Cds.OrderLimitationView limitation)
			: base(login, limitation)
		{
			_login = login;
		}

		public override SDControl.TypeDisplay[] HandledTypes
		{
			get
			{
				// Creates the array of order, quote and order payment type displays once and
				// returns the same array afterward.
				if (_handledTypes == null)
				{
					_handledTypes = new SDControl.TypeDisplay[] 
					{
            HelperClass.OrderTypeDisplay,
            HelperClass.QuoteTypeDisplay,
            HelperClass.OrderPaymentTypeDisplay
          };
				}

				return _handledTypes;
			}
		}

		public override SD.Windows.Forms.TypeDisplay MyTypeDisplay
		{
			get
			{
				// While the init flag is set, the all-orders pad type display is fetched from
				// HelperClass on access.
				if (_isMyTypeDisplayInitNeeded)
				{
					_myTypeDisplay = HelperClass.OrderPadTypeDisplayForAllOrders;
				}

				return _myTypeDisplay;
			}
		}

		public object CapturingOrderId
		{
			get
			{
				return _capturingOrderId;
			}
		}

		public object[] MassOrderIds
		{
			get
			{
				return _massOrderIds;
			}
		}

		/// <summary>
		/// Perform the required actions and depending on the results, return true or false for Continue.
		/// </summary>
		public override bool FinishProcess()
		{
			// The base result is what this method returns on every path except a cancelled action
			// choice, which returns false.
			bool commonContinue = base.FinishProcess();
			// Without OK there is nothing to follow up, so the base result is passed through.
			if(DialogResult != System.Windows.Forms.DialogResult.OK)
			{
				return commonContinue;
			}

			// A captured order takes priority: its id is recorded and neither the choice window
			// nor the mass order steps run.
			Cds.OrderView capturingOrder = Cds.OrderServiceManager.MyInstance.GetCapturedOrder(_login);
			if(capturingOrder != null)
			{
				_capturingOrderId = capturingOrder.Id;
				return commonContinue;
			}

			// The edit choice only applies to exactly one selected id; zero or several selections
			// return the base result.
			if((SelectedIds == null) || (SelectedIds.Length != 1))
			{
				return commonContinue;
			}

			// The full view must really be an OrderView; any other view or null ends here.
			Services.BaseView order = Cds.OrderServiceManager.MyInstance.GetFullView(_login, SelectedIds[0].ToString());
			if((order == null) || (!(order is Cds.OrderView)))
			{
				return commonContinue;
			}

			Cds.OrderView realOrder = (Cds.OrderView)order;
			// A null validation is treated as allowed; only an explicit false refuses editing.
			Services.ValidationView validation = Cds.OrderServiceManager.MyInstance.GetOrderRight(_login, realOrder, Cds.OrderFunctionEnum.Edit);
			if((validation != null) && (!validation.Value))
			{
				return commonContinue;
			}

			bool massOrderWished = false;
			// The wait cursor is restored on each exit from the choice block, including the early
			// false return.
			this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
			using (SecondaryWindowManager simpleOrderChoice = new SecondaryWindowManager())
			{
				simpleOrderChoice.TitleIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Order");
				simpleOrderChoice.DefinitionImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Order", 32, 32);
				simpleOrderChoice.DefinitionText = FindMessage(LocalizationEnum.GlossaryDefinitionForActionChoice);
				simpleOrderChoice.TitleText = FindMessage(LocalizationEnum.SingularTextForActionChoice);
				simpleOrderChoice.Size = PresentationLayer.PresentationLayerHelper.cSecondaryWindowBigSize;

				Services.ListItemView massItem = new Services.ListItemView("MassOrder", FindMessage(LocalizationEnum.MassOrderEdition));
				Services.ListItemView simpleItem = new Services.ListItemView("SimpleOrder", FindMessage(LocalizationEnum.SimpleOrderEdition));
				Services.ListItemView[] allItems = new Services.ListItemView[] { massItem, simpleItem };
				// A fresh id per call keeps this list attribute distinct from any other list.
				Guid myListId = Guid.NewGuid();
				using (PresentationLayer.IListDataControlManager listManager = Torvozo.Application.HelperClass.GetListAttributeTypeViewControlManager(
					new Services.ListAttributeTypeView(myListId.ToString(), null, simpleItem, Services.AttributeValueRestrictionsEnum.OnlyAvailableListValuesPossible, allItems)))
				{
					using (PresentationLayer.ControlListData selectionControl = new PresentationLayer.ControlListData(listManager))
					{
						// The result is read right after raising the event, so the handler must
						// show the choice window to completion before returning.
						OnSecondaryWindowRequired(
							new SecondaryWindowEventArgs(simpleOrderChoice, selectionControl));

						// Cancelling or leaving no list item selected returns false, overriding
						// the base result.
						if ((simpleOrderChoice.DialogResult != DialogResult.OK) ||
							!(listManager.Value is PresentationLayer.ListItem))
						{
							this.Cursor = System.Windows.Forms.Cursors.Default;
							return false;
						}

						PresentationLayer.ListItem resultItem = (PresentationLayer.ListItem)listManager.Value;
						// Mass editing is chosen only when the picked item's id equals the
						// "MassOrder" item's id; any other item means simple editing.
						if (resultItem.Id == massItem.Id)
						{
							massOrderWished = true;
						}
					}
				}

				// The icon and bitmap created for the window are disposed explicitly here.
				simpleOrderChoice.TitleIcon.Dispose();
				simpleOrderChoice.DefinitionImage.Dispose();
				simpleOrderChoice.Dispose();
			} // end simpleOrderChoice
			this.Cursor = System.Windows.Forms.Cursors.Default;

			if (massOrderWished)
			{
				// Reuses the validation variable for the mass order check, whose message is shown
				// before any customer is chosen.
				validation = Cds.OrderServiceManager.MyInstance.ValidateMassOrder(_login, realOrder);
				// Example: header text "Mass order" and reference "A12" give "Mass order (A12)".
				string validationHeader = (realOrder != null) ? (FindMessage(LocalizationEnum.MassOrderValidationHeader) + " (" + realOrder.InternalReference + ")") : null;
				Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validation, validationHeader);

				// check here before we address the customers
				if ((validation == null) || (validation.Value == true))
				{
					// now the customers must be chosen
					this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
					// The customer pad is shown through the same secondary-window event, and its
					// DialogResult and SelectedIds are read afterward.
					using (Torvozo.Application.ObjectPadWindowManager customerManager = new B2CCustomerObjectPadWindowManager(_login, false))
					{
						this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(customerManager, null));
						this.Cursor = System.Windows.Forms.Cursors.Default;
						if ((customerManager.DialogResult == DialogResult.OK) &&
							(customerManager.SelectedIds != null) &&
							(customerManager.SelectedIds.Length > 0))
						{
							List<Services.ShortView> selectedCustomers = new List<Services.ShortView>();
							// Each selected id is turned into a short view; ids for which the
							// service returns null are skipped.
							for (int i = 0; i < customerManager.SelectedIds.Length; i++)
							{
								Services.ShortView selectedCustomer = Cds.B2CCustomerServiceManager.MyInstance.GetShortView(_login, customerManager.SelectedIds[i].ToString());
								if (selectedCustomer != null)
								{
									selectedCustomers.Add(selectedCustomer);
								}
							}

							// Mass orders are created only when at least one customer view was
							// found.
							if (selectedCustomers.Count > 0)
							{
								Cds.OrderView[] massOrders = Cds.OrderServiceManager.MyInstance.CreateMassOrders(_login, realOrder, selectedCustomers.ToArray());
								List<string> massOrdersIds = new List<string>();

								if ((massOrders != null) &&
									(massOrders.Length > 0))
								{
									foreach(var ord in massOrders)
									{
										massOrdersIds.Add(ord.Id);
									}

									// Ids are stored only when the service returned one or more
									// orders, so MassOrderIds stays null for an empty result.
									_massOrderIds = massOrdersIds.ToArray();

									this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
									// The error report is shown only when the service returns one;
									// its title comes from the report's summary information.
									ReportDocument massOrdersErrors = Cds.OrderServiceManager.MyInstance.GetMassOrdersErrorsReport(_login);
									if (massOrdersErrors != null)
									{
										using (SecondaryWindowManager massErrorReporterWindow = new SecondaryWindowManager())
										{
											massErrorReporterWindow.TitleIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Order");
											massErrorReporterWindow.DefinitionImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Order", 32, 32);
											massErrorReporterWindow.DefinitionText = FindMessage(LocalizationEnum.MassOrderErrorReportDefinitionText);
											massErrorReporterWindow.TitleText = massOrdersErrors.SummaryInfo.ReportTitle;
											massErrorReporterWindow.Size = PresentationLayer.PresentationLayerHelper.cStandardWindowSize;
											massErrorReporterWindow.ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.BottomBar;
											using (ReportViewerControl reportViewer = new ReportViewerControl())
											{
												reportViewer.ReportDocument = massOrdersErrors;
												// The touch screen extension is attached only while
												// the report window is up and removed right after.
												if (UseTouchScreenExtension)
												{
													TouchScreenExtension.Add(reportViewer);
												}

												OnSecondaryWindowRequired(
												new SecondaryWindowEventArgs(massErrorReporterWindow, reportViewer));

												if (UseTouchScreenExtension)
												{
													TouchScreenExtension.Remove(reportViewer);
												}
											}

											massErrorReporterWindow.TitleIcon.Dispose();
											massErrorReporterWindow.DefinitionImage.Dispose();
											massErrorReporterWindow.Dispose();
										} // end using massErrorReporterWindow
									}
									this.Cursor = System.Windows.Forms.Cursors.Default;
								}
							}
						}
					} // end customerManager
					// Restores the cursor for paths that skipped the inner resets.
					this.Cursor = System.Windows.Forms.Cursors.Default;
				} // end validation OK?
			} // end mass order wished

			return commonContinue;
		}
	}
}

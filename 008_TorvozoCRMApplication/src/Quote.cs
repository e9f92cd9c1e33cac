/*
 * Quote variant of the order object that differs only in how it names itself, through localized
 * quote labels in ToString and in its short view.
 */
using Torvozo.Application;
using Services = Torvozo.Services;
using Cds = Torvozo.CRMServices;
using Torvozo.Internationalization;
using SD = TorvoZo;
using SDControl = TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
	/// <summary>
	/// DEPRECATED! Quotes are now treated like orders.
	/// </summary>
	class Quote : Order
	{
		private const int _cLocalizationDomain = 27;

		private enum LocalizationEnum
		{
			QuoteLabel,
			NewQuoteLabel
		}

		/// <summary>
		/// Text numbers are enum ordinals in domain 27: QuoteLabel is 0, NewQuoteLabel is 1.
		/// </summary>
		private static string FindMessage(LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
		}

		public Quote(SD.Windows.Forms.IWindowManager windowManagerOwner, Services.LoginView login, Cds.OrderView orderView)
			: base(windowManagerOwner, login, orderView)
		{
		}

		/// <summary>
		/// Copies id, internal reference and ToString text into a new short view; null input gives
		/// null.
		/// </summary>
		internal static Services.ShortView QuoteToShortView(Quote order)
		{
			if (order == null)
			{
				return null;
			}

			Services.ShortView toReturn = new Services.ShortView();
			toReturn.Id = order.Id;
			toReturn.ShortName = order.InternalReference;
			toReturn.StringRepresentation = order.ToString();

			return toReturn;
		}

		public override string ToString()
		{
			// A null or empty reference yields the new-quote label; otherwise reference Q7 gives
			// the quote label, a space, then Q7.
			if (string.IsNullOrEmpty(InternalReference))
			{
				return FindMessage(LocalizationEnum.NewQuoteLabel);
			}

			return FindMessage(LocalizationEnum.QuoteLabel) + " " + InternalReference;
		}
	}
}

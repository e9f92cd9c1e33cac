/*
 * Lists B2C customers through the base list window manager, using the B2C customer pad type
 * display and optional initial items.
 */
using Torvozo.Application;
using Torvozo.Internationalization;

namespace Torvozo.CRMApplication
{
	public class B2CCustomerListWindowManager : ListWindowManager
	{
		/// <summary>
		/// Starts the list with a null item array by chaining to the two-argument constructor.
		/// </summary>
		public B2CCustomerListWindowManager(Services.LoginView login)
			: this(login, null)
		{
		}

		public B2CCustomerListWindowManager(Services.LoginView login, object[] items)
			: base(HelperClass.B2CCustomerPadTypeDisplay, items)
		{
		}
	}
}

/*
 * Builds the localization database file name from the executing assembly's simple name plus
 * ".mdb".
 */
using System.Reflection;

namespace Torvozo.CRMApplication
{
	static internal class MyLocalization
	{
		public static string MdbFileName
		{
			get
			{
				return Assembly.GetExecutingAssembly().GetName().Name + ".mdb";
			}
		}
	}
}

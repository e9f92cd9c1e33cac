// Stand-in of the CRM server (Torvozo.Services): currencies and amount formatting.
using System.Collections.Generic;
using System.Globalization;

namespace Torvozo.Services
{
    public class CurrencyView : BaseView
    {
        public CurrencyView(string id, string symbol, int decimals)
        {
            Id = id;
            Symbol = symbol;
            Decimals = decimals;
            StringRepresentation = id;
        }

        public string Symbol { get; private set; }
        public int Decimals { get; private set; }
    }

    public class CurrencyServiceManager
    {
        public static readonly CurrencyServiceManager MyInstance = new CurrencyServiceManager();

        private readonly Dictionary<string, CurrencyView> _currencies = new Dictionary<string, CurrencyView>();

        private CurrencyServiceManager()
        {
            MainCurrency = AddCurrency(new CurrencyView("EUR", "\u20ac", 2));
            AddCurrency(new CurrencyView("CHF", "CHF", 2));
        }

        public CurrencyView MainCurrency { get; set; }

        public CurrencyView AddCurrency(CurrencyView currency)
        {
            _currencies[currency.Id] = currency;
            return currency;
        }

        public CurrencyView[] GetCurrencies()
        {
            return new List<CurrencyView>(_currencies.Values).ToArray();
        }

        public CurrencyView GetMainCurrency()
        {
            return MainCurrency;
        }

        /// <summary>The currency with that id, or null.</summary>
        public CurrencyView GetCurrency(string id)
        {
            CurrencyView currency;
            return (id != null && _currencies.TryGetValue(id, out currency)) ? currency : null;
        }

        /// <summary>"12.50 EUR"-style text; null without a currency.</summary>
        public string Format(decimal amount, CurrencyView currency)
        {
            if (currency == null)
            {
                return null;
            }
            return amount.ToString("N" + currency.Decimals, CultureInfo.CurrentCulture) + " " + currency.Symbol;
        }
    }
}

// Stand-in of the CRM server (Torvozo.CRMServices): customer cards. Keeps what it is given, takes the
// card types, contracts and blocking reasons from CRMServer.ini and checks the login's rights
// ("Card.<function>").
using System;
using System.Collections.Generic;
using System.Linq;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    public class CardServiceManager : ObjectPadServiceManager
    {
        public static readonly CardServiceManager MyInstance = new CardServiceManager();

        private readonly Dictionary<string, string> _capturedCardIds = new Dictionary<string, string>();

        protected override string RightPrefix
        {
            get { return "Card"; }
        }

        protected override string Represent(BaseView view)
        {
            CardView card = (CardView)view;
            return card.Id + (string.IsNullOrEmpty(card.BlockingReasonId) ? "" : " (blocked)");
        }

        public CardView CreateNewCard(LoginView login, string b2cCustomerId)
        {
            if (!GetObjectPadRight(login, ObjectPadFunctionEnum.Create).Value)
            {
                return null;
            }
            CardView card = new CardView();
            card.B2CCustomerId = b2cCustomerId;
            card.CreationDate = DateTime.Now;
            card.DeliveryDate = DateTime.Today;
            card.ValidityEndDate = DateTime.Today.AddYears(1);
            return CreateNew(card);
        }

        public CardView[] GetCards(LoginView login, string b2cCustomerId)
        {
            return StoredViews.Cast<CardView>().Where(c => c.B2CCustomerId == b2cCustomerId).Select(c => (CardView)c.Copy()).ToArray();
        }

        /// <summary>The contracts are listed for the card's type only ("type/contract" keys).</summary>
        public ShortView[] GetListItem(LoginView login, CardView card, CardDataListEnum list)
        {
            ShortView[] items = ServerData.List(list.ToString());
            if (list == CardDataListEnum.ContractList)
            {
                items = items.Where(i => card != null && i.Id.StartsWith(card.ContractTypeId + "/")).ToArray();
            }
            return items;
        }

        public ValidationView GetCardRight(LoginView login, ShortView b2cCustomer, CardView card, CardFunctionEnum function)
        {
            return login.CheckRight(RightPrefix + "." + function);
        }

        public void SetCapturedCardId(LoginView login, string cardId)
        {
            _capturedCardIds[login.UserName] = cardId;
        }

        public string GetCapturedCardId(LoginView login)
        {
            string id;
            return _capturedCardIds.TryGetValue(login.UserName, out id) ? id : null;
        }
    }
}

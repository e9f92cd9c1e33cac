// Stand-in of the CRM server (Torvozo.CRMServices): parent/child links between customers. Keeps the
// links it is given; the rights are the login's "B2CCustomerLink.<function>", and a customer can be
// neither its own parent nor linked twice.
using System.Collections.Generic;
using System.Linq;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    public class B2CCustomerLinkServiceManager
    {
        public static readonly B2CCustomerLinkServiceManager MyInstance = new B2CCustomerLinkServiceManager();

        private readonly List<KeyValuePair<string, string>> _links = new List<KeyValuePair<string, string>>();

        private static ShortView Short(LoginView login, string id)
        {
            return B2CCustomerServiceManager.MyInstance.GetShortView(login, id);
        }

        public ShortView[] GetParents(LoginView login, ShortView child)
        {
            return _links.Where(l => child != null && l.Value == child.Id).Select(l => Short(login, l.Key)).Where(s => s != null).ToArray();
        }

        public ShortView[] GetChildren(LoginView login, ShortView parent)
        {
            return _links.Where(l => parent != null && l.Key == parent.Id).Select(l => Short(login, l.Value)).Where(s => s != null).ToArray();
        }

        /// <summary>The right to add, open or remove the link between parent and child (either may
        /// be null when it is not chosen yet).</summary>
        public ValidationView GetLinkRight(LoginView login, ShortView parent, ShortView child, B2CCustomerLinksFunctionEnum function)
        {
            ValidationView right = login.CheckRight("B2CCustomerLink." + function);
            if (right.Value && function == B2CCustomerLinksFunctionEnum.AddLink && parent != null && child != null)
            {
                if (parent.Id == child.Id)
                {
                    return new ValidationView(false, "A customer cannot be linked to itself.");
                }
                if (_links.Contains(new KeyValuePair<string, string>(parent.Id, child.Id)))
                {
                    return new ValidationView(false, child.StringRepresentation + " is already linked to " + parent.StringRepresentation + ".");
                }
            }
            return right;
        }

        private ValidationView Add(LoginView login, ShortView parent, ShortView child)
        {
            ValidationView right = GetLinkRight(login, parent, child, B2CCustomerLinksFunctionEnum.AddLink);
            if (right.Value)
            {
                _links.Add(new KeyValuePair<string, string>(parent.Id, child.Id));
            }
            return right;
        }

        private ValidationView Remove(LoginView login, ShortView parent, ShortView child)
        {
            ValidationView right = GetLinkRight(login, parent, child, B2CCustomerLinksFunctionEnum.RemoveLink);
            if (right.Value && !_links.Remove(new KeyValuePair<string, string>(parent.Id, child.Id)))
            {
                return new ValidationView(false, "No such link.");
            }
            return right;
        }

        public ValidationView AddParentLink(LoginView login, ShortView source, ShortView parent)
        {
            return Add(login, parent, source);
        }

        public ValidationView AddChildLink(LoginView login, ShortView source, ShortView child)
        {
            return Add(login, source, child);
        }

        public ValidationView RemoveParentLink(LoginView login, ShortView source, ShortView parent)
        {
            return Remove(login, parent, source);
        }

        public ValidationView RemoveChildLink(LoginView login, ShortView source, ShortView child)
        {
            return Remove(login, source, child);
        }
    }
}

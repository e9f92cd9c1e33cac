// Stand-in of the CRM server (Torvozo.CRMServices): B2C and B2B customers and their groups. Keeps
// what it is given, checks the login's rights ("B2CCustomer.<function>"), reads the mandatory fields
// from the [B2CMandatoryFields] section of CRMServer.ini and builds the history reports from the
// orders it holds.
using System;
using System.Collections.Generic;
using System.Linq;
using CrystalDecisions.CrystalReports.Engine;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    public class B2CCustomerServiceManager : ObjectPadServiceManager
    {
        public static readonly B2CCustomerServiceManager MyInstance = new B2CCustomerServiceManager();

        private int _lastReference;

        protected override string RightPrefix
        {
            get { return "B2CCustomer"; }
        }

        protected override string Represent(BaseView view)
        {
            B2CCustomerView customer = (B2CCustomerView)view;
            string name = ((customer.LastName ?? "") + " " + (customer.FirstName ?? "")).Trim();
            return name.Length > 0 ? name : customer.InternalReference;
        }

        public override ShortView ToShortView(BaseView view)
        {
            return new ShortView(view.Id, ((B2CCustomerView)view).InternalReference, view.StringRepresentation);
        }

        protected override bool IsInLimitation(BaseView view, object limitation)
        {
            B2CCustomerView customer = (B2CCustomerView)view;
            return limitation == null || limitation.Equals(customer.IsGroup);
        }

        /// <summary>The name shown for a customer id; empty when it is unknown.</summary>
        public string NameOf(string id)
        {
            BaseView customer = Stored<BaseView>(id);
            return customer == null ? string.Empty : customer.StringRepresentation;
        }

        public bool IsMandatoryField(B2CMandatoryFieldsEnum field)
        {
            B2CMandatoryFieldsEnum listed;
            return ServerData.Section("B2CMandatoryFields").Any(l => Enum.TryParse(l.Key, true, out listed) && listed == field && l.Value == "1");
        }

        protected override ValidationView Validate(BaseView view)
        {
            B2CCustomerView customer = (B2CCustomerView)view;
            // Generic attribute values named after a customer field (LastName, FirstName, Town...) fill it;
            // each value given is the one that its attribute shows from then on.
            foreach (AttributeView attribute in (customer.GenericAttributes ?? new Dictionary<string, AttributeView>()).Values)
            {
                System.Reflection.PropertyInfo field = typeof(B2CCustomerView).GetProperty(attribute.AttributeTypeId);
                if (field != null && field.PropertyType == typeof(string))
                {
                    field.SetValue(customer, attribute.Value as string, null);
                }
                AttributeTypeView type;
                if (customer.GenericAttributeTypes.TryGetValue(attribute.AttributeTypeId, out type))
                {
                    type = (AttributeTypeView)type.Copy();
                    type.DefaultValue = attribute.Value;
                    customer.GenericAttributeTypes[attribute.AttributeTypeId] = type;
                }
            }
            if (!customer.IsGroup)
            {
                Dictionary<B2CMandatoryFieldsEnum, object> values = new Dictionary<B2CMandatoryFieldsEnum, object>
                {
                    { B2CMandatoryFieldsEnum.Name, customer.LastName }, { B2CMandatoryFieldsEnum.FirstName, customer.FirstName },
                    { B2CMandatoryFieldsEnum.EMail, customer.EMail }, { B2CMandatoryFieldsEnum.Town, customer.Town },
                    { B2CMandatoryFieldsEnum.ZipCode, customer.ZipCode }, { B2CMandatoryFieldsEnum.Address1, customer.Address1 },
                    { B2CMandatoryFieldsEnum.Phone, customer.PhoneNumber }, { B2CMandatoryFieldsEnum.MobilePhone, customer.MobilePhoneNumber },
                    { B2CMandatoryFieldsEnum.Country, customer.CountryId }, { B2CMandatoryFieldsEnum.Photo, customer.Photo },
                };
                foreach (KeyValuePair<B2CMandatoryFieldsEnum, object> value in values)
                {
                    if (IsMandatoryField(value.Key) && (value.Value == null || value.Value as string == string.Empty))
                    {
                        return new ValidationView(false, value.Key + " is mandatory.");
                    }
                }
            }
            return new ValidationView(true);
        }

        public B2CCustomerView CreateNewB2CCustomer(LoginView login, B2CCustomerContactTypeEnum contactType)
        {
            if (!GetObjectPadRight(login, ObjectPadFunctionEnum.Create).Value)
            {
                return null;
            }
            B2CCustomerView customer = new B2CCustomerView();
            customer.ContactType = contactType;
            customer.BirthDate = DateTime.Today;
            customer.BirthDateUnknown = true;
            customer.CardsQuantityAllowed = CardQuantityEnum.Several;
            customer.InternalReference = (contactType == B2CCustomerContactTypeEnum.B2BOne ? "B" : "C") + (++_lastReference).ToString("00000");
            return CreateNew(customer);
        }

        /// <summary>A new group named after the given customer (its future member, linked by the caller).</summary>
        public B2CCustomerView CreateNewB2CCustomerGroup(LoginView login, string memberId)
        {
            B2CCustomerView group = CreateNewB2CCustomer(login, B2CCustomerContactTypeEnum.B2COne);
            if (group != null)
            {
                B2CCustomerView stored = Stored<B2CCustomerView>(group.Id);
                stored.IsGroup = true;
                B2CCustomerView member = Stored<B2CCustomerView>(memberId);
                stored.LastName = member == null ? null : member.LastName;
                stored.StringRepresentation = Represent(stored);
                group = (B2CCustomerView)stored.Copy();
            }
            return group;
        }

        /// <summary>A value list of the customer sheet (Nationalities, Headings, B2CCustomerTypes,
        /// FiliationBonds, Countries), from CRMServer.ini.</summary>
        public ShortView[] GetListItem(LoginView login, string listName)
        {
            return ServerData.List(listName);
        }

        /// <summary>The parts of the customer sheet hidden for the customer: a group has no cards
        /// and no groups of its own; a single customer has no members.</summary>
        public AvailableProperties4B2CCustomerWindow GetHiddenProperties(LoginView login, B2CCustomerView customer)
        {
            if (customer == null)
            {
                return AvailableProperties4B2CCustomerWindow.None;
            }
            return customer.IsGroup ? AvailableProperties4B2CCustomerWindow.Cards | AvailableProperties4B2CCustomerWindow.Groups | AvailableProperties4B2CCustomerWindow.ListOfParents
                : AvailableProperties4B2CCustomerWindow.GroupsOfGroup | AvailableProperties4B2CCustomerWindow.ListOfChilds;
        }

        /// <summary>Everything is locked for a login without the update right.</summary>
        public AvailableProperties4B2CCustomerWindow GetDisabledProperties(LoginView login, B2CCustomerView customer)
        {
            return login.HasRight(RightPrefix + "." + ObjectFunctionEnum.Update) ? AvailableProperties4B2CCustomerWindow.None : (AvailableProperties4B2CCustomerWindow)31;
        }

        public ShortView[] GetB2BCustomers()
        {
            return StoredViews.Cast<B2CCustomerView>().Where(c => c.ContactType == B2CCustomerContactTypeEnum.B2BOne).Select(c => ToShortView(c)).ToArray();
        }

        /// <summary>The groups whose generic attributes hold all the given values.</summary>
        public ListItemView[] GetB2CCustomerGroups(LoginView login, Dictionary<string, AttributeView> attributes)
        {
            return StoredViews.Cast<B2CCustomerView>().Where(c => c.IsGroup && (attributes == null || attributes.Values.All(a =>
                c.GenericAttributes != null && c.GenericAttributes.ContainsKey(a.AttributeTypeId) && Equals(c.GenericAttributes[a.AttributeTypeId].Value, a.Value))))
                .Select(c => new ListItemView(c.Id, c.StringRepresentation)).ToArray();
        }

        /// <summary>The members of a group made by the fast group wizard.</summary>
        public B2CCustomerView[] GetExistingFastChildren(LoginView login, B2CCustomerView group)
        {
            return B2CCustomerLinkServiceManager.MyInstance.GetChildren(login, ToShortView(group)).Select(c => (B2CCustomerView)GetFullView(login, c.Id)).ToArray();
        }

        /// <summary>Creates that many members in the group.</summary>
        public B2CCustomerView[] CreateNewFastB2CCustomers(LoginView login, B2CCustomerView group, int quantity)
        {
            List<B2CCustomerView> created = new List<B2CCustomerView>();
            for (int i = 0; i < quantity; i++)
            {
                B2CCustomerView member = CreateNewB2CCustomer(login, B2CCustomerContactTypeEnum.B2COne);
                if (member == null)
                {
                    break;
                }
                if (group != null)
                {
                    B2CCustomerView stored = Stored<B2CCustomerView>(member.Id);
                    stored.LastName = group.LastName;
                    stored.GenericAttributeTypes = FastAttributes("FastMemberAttributes", stored);
                    stored.StringRepresentation = Represent(stored);
                    B2CCustomerLinkServiceManager.MyInstance.AddChildLink(login, ToShortView(group), ToShortView(stored));
                    member = (B2CCustomerView)stored.Copy();
                }
                created.Add(member);
            }
            return created.ToArray();
        }

        public B2CCustomerView GetFastB2CCustomer(LoginView login, string id)
        {
            B2CCustomerView customer = (B2CCustomerView)GetFullView(login, id);
            if (customer != null && customer.GenericAttributeTypes.Count == 0)
            {
                customer.GenericAttributeTypes = FastAttributes(customer.IsGroup ? "FastGroupAttributes" : "FastMemberAttributes", customer);
            }
            return customer;
        }

        /// <summary>The generic attributes of the fast group wizard ("id=label" lines of the section);
        /// each starts with the value of the customer's field of the same name.</summary>
        public static Dictionary<string, AttributeTypeView> FastAttributes(string section, B2CCustomerView customer)
        {
            return ServerData.Section(section).ToDictionary(l => l.Key, l =>
            {
                System.Reflection.PropertyInfo field = customer == null ? null : typeof(B2CCustomerView).GetProperty(l.Key);
                return (AttributeTypeView)new StringAttributeTypeView(l.Key, l.Value, field == null ? null : field.GetValue(customer, null) as string);
            });
        }

        /// <summary>An unsaved group carrying the attributes that the fast group wizard asks for.</summary>
        public B2CCustomerView GetFastGroupTemplate(LoginView login)
        {
            B2CCustomerView group = new B2CCustomerView();
            group.IsGroup = true;
            group.GenericAttributeTypes = FastAttributes("FastGroupAttributes", null);
            return group;
        }

        private ReportDocument OrdersReport(string title, ShortView customer, Func<OrderView, bool> filter)
        {
            ReportDocument report = Reports.Create(title + " " + (customer == null ? "" : customer.StringRepresentation), "Order", "Date", "Status", "Amount");
            foreach (OrderView order in OrderServiceManager.MyInstance.StoredViews.OfType<OrderView>().Where(o => customer != null && o.B2CCustomerId == customer.Id && filter(o)))
            {
                Reports.AddRow(report, order.InternalReference, order.OrderDate.ToShortDateString(), order.Status.ToString(), order.TotalAmount.ToString());
            }
            return report;
        }

        public ReportDocument GetOrderHistoryReport(LoginView login, ShortView customer)
        {
            return OrdersReport("Orders", customer, o => !o.IsQuote);
        }

        /// <summary>Sales: the produced and delivered orders.</summary>
        public ReportDocument GetSaleHistoryReport(LoginView login, ShortView customer)
        {
            return OrdersReport("Sales", customer, o => o.Status == OrderStatusEnum.Produced || o.Status == OrderStatusEnum.Delivered || o.Status == OrderStatusEnum.Closed);
        }

        /// <summary>Rides: the tickets of the customer's orders.</summary>
        public ReportDocument GetRideHistoryReport(LoginView login, ShortView customer)
        {
            ReportDocument report = Reports.Create("Rides " + (customer == null ? "" : customer.StringRepresentation), "Order", "Ticket", "Conformity");
            foreach (OrderView order in OrderServiceManager.MyInstance.StoredViews.OfType<OrderView>())
            {
                foreach (OrderOperationView operation in OrderServiceManager.MyInstance.GetOrderOperations(login, order))
                {
                    foreach (OrderOperationItemView item in (operation.Items ?? new OrderOperationItemView[0]).Where(i => customer != null && i.B2CCustomerId == customer.Id))
                    {
                        Reports.AddRow(report, order.InternalReference, item.StringRepresentation, item.ConformityStatus.ToString());
                    }
                }
            }
            return report;
        }

        /// <summary>Miles: one per unit of amount of the delivered orders.</summary>
        public ReportDocument GetMilesHistoryReport(LoginView login, ShortView customer)
        {
            ReportDocument report = Reports.Create("Miles " + (customer == null ? "" : customer.StringRepresentation), "Order", "Miles");
            foreach (OrderView order in OrderServiceManager.MyInstance.StoredViews.OfType<OrderView>().Where(o => customer != null && o.B2CCustomerId == customer.Id && o.Status == OrderStatusEnum.Delivered))
            {
                Reports.AddRow(report, order.InternalReference, ((int)order.TotalAmount).ToString());
            }
            return report;
        }

        /// <summary>The members of the customer's family (the customers with the same family).</summary>
        public ReportDocument GetFamilyMembersReport(LoginView login, B2CCustomerView customer)
        {
            FamilyView family = customer == null ? null : FamilyServiceManager.MyInstance.Stored<FamilyView>(customer.FamilyId);
            ReportDocument report = Reports.Create("Family " + (family == null ? "" : family.Name), "Member", "Head of family", "Bond");
            if (family != null)
            {
                foreach (B2CCustomerView member in StoredViews.Cast<B2CCustomerView>().Where(c => c.FamilyId == family.Id))
                {
                    Reports.AddRow(report, member.StringRepresentation, member.FamilyHead ? "X" : "", ServerData.List("FiliationBonds").Where(b => b.Id == member.FiliationBondId).Select(b => b.StringRepresentation).FirstOrDefault());
                }
            }
            return report;
        }
    }
}

// Stand-in of the CRM server (Torvozo.CRMServices): customer, family and card views.
using System;
using System.Collections.Generic;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    public class B2CCustomerView : BaseView
    {
        public B2CCustomerContactTypeEnum ContactType { get; set; }
        /// <summary>True for a group of customers (a family or a B2B customer's group).</summary>
        public bool IsGroup { get; set; }
        public string InternalReference { get; set; }
        public string ExternalReference { get; set; }
        public string LastName { get; set; }
        public string FirstName { get; set; }
        public string B2CCustomerTypeId { get; set; }
        public string NationalityId { get; set; }
        public string HeadingId { get; set; }
        public string CountryId { get; set; }
        public string B2BCustomerId { get; set; }
        public string FamilyId { get; set; }
        public bool FamilyHead { get; set; }
        public string FiliationBondId { get; set; }
        public B2CCustomerKindEnum Kind { get; set; }
        public DateTime BirthDate { get; set; }
        public bool BirthDateUnknown { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string Address3 { get; set; }
        public string Address4 { get; set; }
        public string ZipCode { get; set; }
        public string Town { get; set; }
        public bool BadAddress { get; set; }
        public string PhoneNumber { get; set; }
        public string MobilePhoneNumber { get; set; }
        public string FaxNumber { get; set; }
        public string EMail { get; set; }
        public System.Drawing.Image Photo { get; set; }
        public string Comment { get; set; }
        public bool MailingAllowed { get; set; }
        public bool CommercialMailingAllowed { get; set; }
        public bool ThirdPartMailingAllowed { get; set; }
        public CardQuantityEnum CardsQuantityAllowed { get; set; }
        /// <summary>The generic attributes shown for the customer, by id.</summary>
        public Dictionary<string, AttributeTypeView> GenericAttributeTypes { get; set; } = new Dictionary<string, AttributeTypeView>();
        /// <summary>The values given to generic attributes, by attribute type id.</summary>
        public Dictionary<string, AttributeView> GenericAttributes { get; set; } = new Dictionary<string, AttributeView>();

        public override BaseView Copy()
        {
            B2CCustomerView copy = (B2CCustomerView)base.Copy();
            copy.GenericAttributeTypes = new Dictionary<string, AttributeTypeView>(GenericAttributeTypes);
            copy.GenericAttributes = GenericAttributes == null ? null : new Dictionary<string, AttributeView>(GenericAttributes);
            return copy;
        }
    }

    public class FamilyView : BaseView
    {
        public string Name { get; set; }
        public string Comment { get; set; }
        public string HeadId { get; set; }
    }

    public class CardView : BaseView
    {
        public string B2CCustomerId { get; set; }
        public string ContractTypeId { get; set; }
        public string ContractId { get; set; }
        public string BlockingReasonId { get; set; }
        public DateTime BlockingDate { get; set; }
        public DateTime CreationDate { get; set; }
        public DateTime DeliveryDate { get; set; }
        public DateTime ValidityEndDate { get; set; }
        public bool Favourite { get; set; }
    }
}

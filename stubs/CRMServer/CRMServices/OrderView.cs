// Stand-in of the CRM server (Torvozo.CRMServices): the order, payment and operation views.
using System;
using System.Linq;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    public class OrderView : BaseView
    {
        public string B2CCustomerId { get; set; }
        public string B2BCustomerId { get; set; }
        public string Voucher { get; set; }
        public OrderStatusEnum Status { get; set; }
        public DateTime RegistrationDate { get; set; }
        public string InternalReference { get; set; }
        public string ExternalReference { get; set; }
        public string Comment { get; set; }
        public DateTime IssuingDate { get; set; }
        public string SourceId { get; set; }
        public string RejectionReasonId { get; set; }
        public string LocationId { get; set; }
        public DateTime OrderDate { get; set; }
        public DateTime DeliveryDate { get; set; }
        public bool DeliveryDateUnknown { get; set; }
        public DateTime ExpiryDate { get; set; }
        public OrderConformityStatusEnum ConformityStatus { get; set; }
        public OrderDeliveryModeEnum DeliveryMode { get; set; }
        public string DeliveryContactId { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string Address3 { get; set; }
        public string Address4 { get; set; }
        public string ZipCode { get; set; }
        public string Town { get; set; }
        public string CountryId { get; set; }
        public decimal TotalAmount { get; set; }
        public bool IsQuote { get; set; }
    }

    public class OrderPaymentView : BaseView
    {
        public string B2CCustomerId { get; set; }
        public string B2BCustomerId { get; set; }
        public OrderStatusEnum Status { get; set; }
        public DateTime RegistrationDate { get; set; }
        public string InternalReference { get; set; }
        public string ExternalReference { get; set; }
        public string Comment { get; set; }
        public DateTime EncashmentDate { get; set; }
        public DateTime OrderPaymentDate { get; set; }
        public DateTime ValidityEndDate { get; set; }
        public bool ValidityEndDateUnknown { get; set; }
        public string PaymentTypeId { get; set; }
        public string CurrencyId { get; set; }
        public decimal CurrencyAmount { get; set; }
    }

    /// <summary>One line of an order (a product sold), with its tickets.</summary>
    public class OrderOperationView : BaseView
    {
        public string MainOrderOperationId { get; set; }
        public string B2CCustomerId { get; set; }
        public OrderOperationProductTypeEnum ProductType { get; set; }
        public string CurrencyId { get; set; }
        public decimal UnitPrice { get; set; }
        public decimal Quantity { get; set; }
        public decimal Amount { get; set; }
        public decimal TaxRate { get; set; }
        public OrderOperationItemView[] Items { get; set; }

        public override BaseView Copy()
        {
            OrderOperationView copy = (OrderOperationView)base.Copy();
            copy.Items = Items == null ? null : Items.Select(i => (OrderOperationItemView)i.Copy()).ToArray();
            return copy;
        }
    }

    /// <summary>A ticket of an operation, checked for conformity one by one.</summary>
    public class OrderOperationItemView : BaseView
    {
        public string B2CCustomerId { get; set; }
        public OrderOperationStatusEnum Status { get; set; }
        public OrderConformityStatusEnum ConformityStatus { get; set; }
        public string RejectionReasonId { get; set; }
    }

    /// <summary>Which orders an order pad shows.</summary>
    public class OrderLimitationView
    {
        public OrderLimitationView(OrderLimitationEnum limitation)
        {
            Limitation = limitation;
        }

        public OrderLimitationView(OrderLimitationEnum limitation, string b2cCustomerId)
            : this(limitation)
        {
            B2CCustomerId = b2cCustomerId;
        }

        public OrderLimitationView(OrderLimitationEnum limitation, TimeSpan deadline)
            : this(limitation)
        {
            Deadline = deadline;
        }

        public OrderLimitationEnum Limitation { get; private set; }
        public string B2CCustomerId { get; private set; }
        public TimeSpan Deadline { get; private set; }
    }
}

// Stand-in of the CRM server (Torvozo.CRMServices): orders, quotes and order payments. Keeps what it
// is given, checks the login's rights ("Order.<function>" names) and builds the reports' data.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using CrystalDecisions.CrystalReports.Engine;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    public class OrderServiceManager : ObjectPadServiceManager
    {
        public static readonly OrderServiceManager MyInstance = new OrderServiceManager();

        private readonly Dictionary<string, OrderOperationView[]> _operations = new Dictionary<string, OrderOperationView[]>();
        private readonly Dictionary<string, string> _capturedOrderIds = new Dictionary<string, string>();
        private readonly Dictionary<string, List<string[]>> _massOrderErrors = new Dictionary<string, List<string[]>>();

        protected override string RightPrefix
        {
            get { return "Order"; }
        }

        protected override string Represent(BaseView view)
        {
            OrderView order = view as OrderView;
            if (order != null)
            {
                return order.InternalReference + (order.B2CCustomerId == null ? "" : " - " + B2CCustomerServiceManager.MyInstance.NameOf(order.B2CCustomerId));
            }
            OrderPaymentView payment = (OrderPaymentView)view;
            return payment.InternalReference + " - " + payment.CurrencyAmount + " " + payment.CurrencyId;
        }

        protected override bool IsInLimitation(BaseView view, object limitation)
        {
            OrderLimitationView limit = limitation as OrderLimitationView;
            OrderView order = view as OrderView;
            if (limit == null)
            {
                return true;
            }
            switch (limit.Limitation)
            {
                case OrderLimitationEnum.B2CCustomer:
                    return order != null ? order.B2CCustomerId == limit.B2CCustomerId : ((OrderPaymentView)view).B2CCustomerId == limit.B2CCustomerId;
                case OrderLimitationEnum.Unconfirmed:
                    return order != null && !order.IsQuote && order.Status == OrderStatusEnum.Pending;
                case OrderLimitationEnum.UnconfirmedByDeadline:
                    return order != null && !order.IsQuote && order.Status == OrderStatusEnum.Pending
                        && !order.DeliveryDateUnknown && order.DeliveryDate <= DateTime.Today + limit.Deadline;
                case OrderLimitationEnum.Produced:
                    return order != null && order.Status == OrderStatusEnum.Produced;
                case OrderLimitationEnum.LabelCreation:
                    return order != null && !order.IsQuote && (order.Status == OrderStatusEnum.Produced || order.Status == OrderStatusEnum.Pending);
                default:
                    return true;
            }
        }

        protected override ValidationView Validate(BaseView view)
        {
            OrderView order = view as OrderView;
            if (order != null && !order.IsQuote && string.IsNullOrEmpty(order.B2CCustomerId))
            {
                return new ValidationView(false, "An order needs a B2C customer.");
            }
            if (order != null)
            {
                order.TotalAmount = Sum(order.Id);
            }
            return new ValidationView(true);
        }

        private decimal Sum(string orderId)
        {
            OrderOperationView[] operations;
            return _operations.TryGetValue(orderId, out operations) ? operations.Sum(o => o.Amount) : 0;
        }

        private OrderView NewOrder(bool isQuote)
        {
            OrderView order = new OrderView();
            order.Id = NewId();
            order.InternalReference = (isQuote ? "Q" : "O") + order.Id.Substring(RightPrefix.Length + 1);
            order.IsQuote = isQuote;
            order.Status = OrderStatusEnum.Pending;
            order.ConformityStatus = OrderConformityStatusEnum.Unchecked;
            order.RegistrationDate = DateTime.Now;
            order.OrderDate = DateTime.Today;
            order.DeliveryDate = DateTime.Today;
            order.ExpiryDate = DateTime.Today.AddMonths(1);
            order.DeliveryMode = OrderDeliveryModeEnum.Undefined;
            order.StringRepresentation = Represent(order);
            StoreNew(order);
            return (OrderView)order.Copy();
        }

        public OrderView CreateNewOrder(LoginView login)
        {
            return GetObjectPadRight(login, ObjectPadFunctionEnum.Create).Value ? NewOrder(false) : null;
        }

        public OrderView CreateNewQuote(LoginView login)
        {
            return GetObjectPadRight(login, ObjectPadFunctionEnum.Create).Value ? NewOrder(true) : null;
        }

        public OrderPaymentView CreateNewOrderPayment(LoginView login)
        {
            if (!GetObjectPadRight(login, ObjectPadFunctionEnum.Create).Value)
            {
                return null;
            }
            OrderPaymentView payment = new OrderPaymentView();
            payment.Id = NewId();
            payment.InternalReference = "P" + payment.Id.Substring(RightPrefix.Length + 1);
            payment.Status = OrderStatusEnum.Pending;
            payment.RegistrationDate = DateTime.Now;
            payment.OrderPaymentDate = DateTime.Today;
            payment.EncashmentDate = DateTime.Today;
            payment.ValidityEndDate = DateTime.Today.AddYears(1);
            payment.CurrencyId = CurrencyServiceManager.MyInstance.GetMainCurrency().Id;
            payment.StringRepresentation = Represent(payment);
            StoreNew(payment);
            return (OrderPaymentView)payment.Copy();
        }

        public override BaseView DuplicateObject(LoginView login, BaseView view)
        {
            BaseView copy = base.DuplicateObject(login, view);
            OrderView order = copy as OrderView;
            if (order != null)
            {
                OrderView stored = Stored<OrderView>(order.Id);
                stored.InternalReference = (order.IsQuote ? "Q" : "O") + order.Id.Substring(RightPrefix.Length + 1);
                stored.Status = OrderStatusEnum.Pending;
                stored.ConformityStatus = OrderConformityStatusEnum.Unchecked;
                stored.RejectionReasonId = null;
                stored.StringRepresentation = Represent(stored);
                OrderOperationView[] operations = CopyOperations(view.Id);
                foreach (OrderOperationItemView item in operations.SelectMany(o => o.Items ?? new OrderOperationItemView[0]))
                {
                    item.ConformityStatus = OrderConformityStatusEnum.Unchecked;
                    item.RejectionReasonId = null;
                }
                SetOperations(stored, operations);
                return stored.Copy();
            }
            return copy;
        }

        private OrderOperationView[] CopyOperations(string orderId)
        {
            OrderOperationView[] operations;
            if (orderId == null || !_operations.TryGetValue(orderId, out operations))
            {
                return new OrderOperationView[0];
            }
            return operations.Select(o => (OrderOperationView)o.Copy()).ToArray();
        }

        private void SetOperations(OrderView stored, OrderOperationView[] operations)
        {
            _operations[stored.Id] = operations;
            stored.TotalAmount = operations.Sum(o => o.Amount);
        }

        public override ValidationView RemoveObject(LoginView login, BaseView view)
        {
            ValidationView result = base.RemoveObject(login, view);
            if (result.Value)
            {
                _operations.Remove(view.Id);
            }
            return result;
        }

        public override void DropNewObject(LoginView login, string id)
        {
            base.DropNewObject(login, id);
            if (Stored<BaseView>(id) == null)
            {
                _operations.Remove(id);
            }
        }

        /// <summary>The rights of the login on an order: the login's right "Order.<function>", and
        /// the operations and guest data may only change while the order is pending.</summary>
        public ValidationView GetOrderRight(LoginView login, OrderView order, OrderFunctionEnum function)
        {
            ValidationView right = login.CheckRight(RightPrefix + "." + function);
            if (right.Value && order != null && (function == OrderFunctionEnum.ModifyOperations || function == OrderFunctionEnum.GuestData))
            {
                OrderView stored = Stored<OrderView>(order.Id);
                if (stored != null && stored.Status != OrderStatusEnum.Pending)
                {
                    return new ValidationView(false, order.InternalReference + " is no longer pending.");
                }
            }
            return right;
        }

        public OrderOperationView[] GetOrderOperations(LoginView login, OrderView order)
        {
            return order == null ? new OrderOperationView[0] : CopyOperations(order.Id);
        }

        /// <summary>Stores the operations (their conformity states) given for the order.</summary>
        public ValidationView UpdateOrderOperations(LoginView login, OrderView order, OrderOperationView[] operations)
        {
            OrderView stored = Stored<OrderView>(order == null ? null : order.Id);
            if (stored == null)
            {
                return new ValidationView(false, "Unknown order.");
            }
            if (operations != null)
            {
                SetOperations(stored, operations.Select(o => (OrderOperationView)o.Copy()).ToArray());
            }
            return new ValidationView(true);
        }

        /// <summary>Opens the order for the cash desk's capture of operations.</summary>
        public ValidationView SetCapturedOrder(LoginView login, OrderView order)
        {
            ValidationView right = GetOrderRight(login, order, OrderFunctionEnum.ModifyOperations);
            if (right.Value)
            {
                _capturedOrderIds[login.UserName] = order.Id;
            }
            return right;
        }

        public OrderView GetCapturedOrder(LoginView login)
        {
            string id;
            return _capturedOrderIds.TryGetValue(login.UserName, out id) ? (OrderView)GetFullView(login, id) : null;
        }

        /// <summary>The cash desk adds an operation (a sold product with its tickets) to the captured order.</summary>
        public ValidationView AddCapturedOperation(LoginView login, OrderOperationView operation, int tickets)
        {
            OrderView order = GetCapturedOrder(login);
            if (order == null)
            {
                return new ValidationView(false, "No order is being captured.");
            }
            OrderView stored = Stored<OrderView>(order.Id);
            operation.Id = stored.Id + "/" + (CopyOperations(stored.Id).Length + 1);
            operation.Amount = operation.UnitPrice * operation.Quantity;
            operation.B2CCustomerId = operation.B2CCustomerId ?? stored.B2CCustomerId;
            List<OrderOperationItemView> items = new List<OrderOperationItemView>();
            for (int i = 1; i <= tickets; i++)
            {
                OrderOperationItemView item = new OrderOperationItemView();
                item.Id = operation.Id + "." + i;
                item.B2CCustomerId = operation.B2CCustomerId;
                item.ConformityStatus = OrderConformityStatusEnum.Unchecked;
                item.StringRepresentation = operation.StringRepresentation + " #" + i;
                items.Add(item);
            }
            operation.Items = items.ToArray();
            SetOperations(stored, CopyOperations(stored.Id).Concat(new[] { operation }).ToArray());
            return new ValidationView(true);
        }

        /// <summary>Ends the capture of the login's order.</summary>
        public void EndCapture(LoginView login)
        {
            _capturedOrderIds.Remove(login.UserName);
        }

        /// <summary>The cash desk has produced the order's reservations: its tickets are issued and
        /// the sale is recorded, so the pending order becomes produced.</summary>
        public ValidationView ProduceOrder(LoginView login, string orderId)
        {
            return ChangeStatus(login, orderId, OrderStatusEnum.Pending, OrderStatusEnum.Produced);
        }

        /// <summary>The cash desk has handed the produced order over: it becomes delivered.</summary>
        public ValidationView DeliverOrder(LoginView login, string orderId)
        {
            return ChangeStatus(login, orderId, OrderStatusEnum.Produced, OrderStatusEnum.Delivered);
        }

        private ValidationView ChangeStatus(LoginView login, string orderId, OrderStatusEnum from, OrderStatusEnum to)
        {
            ValidationView right = GetObjectRight(login, null, ObjectFunctionEnum.Update);
            if (!right.Value)
            {
                return right;
            }
            OrderView stored = Stored<OrderView>(orderId);
            if (stored == null || stored.IsQuote || stored.Status != from)
            {
                return new ValidationView(false, (stored == null ? orderId : stored.InternalReference) + " is no " + from.ToString().ToLowerInvariant() + " order.");
            }
            stored.Status = to;
            if (to == OrderStatusEnum.Produced)
            {
                stored.IssuingDate = DateTime.Now;
            }
            return right;
        }

        /// <summary>A mass order copies an order with operations to several customers.</summary>
        public ValidationView ValidateMassOrder(LoginView login, OrderView order)
        {
            if (order == null || CopyOperations(order.Id).Length == 0)
            {
                return new ValidationView(false, "The order has no operations to copy.");
            }
            return login.CheckRight(RightPrefix + "." + ObjectPadFunctionEnum.Create);
        }

        /// <summary>Creates one copy of the order per customer; a customer that the order already
        /// belongs to is refused and written to the login's mass-order error report.</summary>
        public OrderView[] CreateMassOrders(LoginView login, OrderView order, ShortView[] customers)
        {
            List<string[]> errors = new List<string[]>();
            List<OrderView> created = new List<OrderView>();
            foreach (ShortView customer in customers)
            {
                if (customer.Id == order.B2CCustomerId)
                {
                    errors.Add(new[] { customer.StringRepresentation, order.InternalReference + " already belongs to this customer." });
                    continue;
                }
                OrderView copy = (OrderView)DuplicateObject(login, order);
                if (copy == null)
                {
                    errors.Add(new[] { customer.StringRepresentation, "Not allowed." });
                    continue;
                }
                OrderView stored = Stored<OrderView>(copy.Id);
                stored.B2CCustomerId = customer.Id;
                foreach (OrderOperationView operation in _operations[stored.Id])
                {
                    operation.B2CCustomerId = customer.Id;
                    foreach (OrderOperationItemView item in operation.Items ?? new OrderOperationItemView[0])
                    {
                        item.B2CCustomerId = customer.Id;
                    }
                }
                stored.StringRepresentation = Represent(stored);
                created.Add((OrderView)stored.Copy());
            }
            _massOrderErrors[login.UserName] = errors;
            return created.ToArray();
        }

        /// <summary>The errors of the login's last mass order; null when there were none.</summary>
        public ReportDocument GetMassOrdersErrorsReport(LoginView login)
        {
            List<string[]> errors;
            if (!_massOrderErrors.TryGetValue(login.UserName, out errors) || errors.Count == 0)
            {
                return null;
            }
            ReportDocument report = Reports.Create("Mass order errors", "Customer", "Error");
            foreach (string[] error in errors)
            {
                Reports.AddRow(report, error);
            }
            return report;
        }

        public ReportDocument GetOrderCheckingReport(LoginView login, OrderView order)
        {
            ReportDocument report = Reports.Create("Checking " + order.InternalReference, "Operation", "Ticket", "Customer", "Conformity");
            foreach (OrderOperationView operation in CopyOperations(order.Id))
            {
                AddCheckingRows(report, operation);
            }
            return report;
        }

        public ReportDocument GetOrderOperationCheckingReport(LoginView login, OrderOperationView operation)
        {
            ReportDocument report = Reports.Create("Checking " + operation.StringRepresentation, "Operation", "Ticket", "Customer", "Conformity");
            AddCheckingRows(report, operation);
            return report;
        }

        public ReportDocument GetOrderOperationItemCheckingReport(LoginView login, OrderOperationItemView item)
        {
            ReportDocument report = Reports.Create("Checking " + item.StringRepresentation, "Operation", "Ticket", "Customer", "Conformity");
            Reports.AddRow(report, "", item.StringRepresentation, B2CCustomerServiceManager.MyInstance.NameOf(item.B2CCustomerId), item.ConformityStatus.ToString());
            return report;
        }

        private static void AddCheckingRows(ReportDocument report, OrderOperationView operation)
        {
            foreach (OrderOperationItemView item in operation.Items ?? new OrderOperationItemView[0])
            {
                Reports.AddRow(report, operation.StringRepresentation, item.StringRepresentation, B2CCustomerServiceManager.MyInstance.NameOf(item.B2CCustomerId), item.ConformityStatus.ToString());
            }
        }

        /// <summary>Value lists of the order sheet; the B2B customers are the stored ones.</summary>
        public ShortView[] GetListItem(LoginView login, OrderView order, OrderDataListEnum list)
        {
            if (list == OrderDataListEnum.B2BCustomers)
            {
                return B2CCustomerServiceManager.MyInstance.GetB2BCustomers();
            }
            return ServerData.List(list.ToString());
        }

        /// <summary>The order's conformity is no field of the sheet: it is set with the conformity
        /// buttons, which offer it on the order node while the field is hidden.</summary>
        public AvailableProperties4OrderWindow GetHiddenProperties(LoginView login, OrderView order)
        {
            return AvailableProperties4OrderWindow.ConformityStatus;
        }

        /// <summary>Everything but the comment is locked once an order is no longer pending, and
        /// everything without the update right.</summary>
        public AvailableProperties4OrderWindow GetDisabledProperties(LoginView login, OrderView order)
        {
            AvailableProperties4OrderWindow all = (AvailableProperties4OrderWindow)4095;
            if (!login.HasRight(RightPrefix + "." + ObjectFunctionEnum.Update))
            {
                return all;
            }
            OrderView stored = order == null ? null : Stored<OrderView>(order.Id);
            return (stored != null && stored.Status != OrderStatusEnum.Pending) ? all & ~AvailableProperties4OrderWindow.Comment : AvailableProperties4OrderWindow.None;
        }

        /// <summary>Produces the kind of document for the orders as the letter configuration says: a
        /// kind that it does not produce is refused; each order's document is the kind's template
        /// filled in. The documents go into runtime/out, the stand-in's printers and outbox: one file
        /// named after the kind and its printer, or, for a mail, an .eml file from the mail sender to
        /// the customer with the configured subject.</summary>
        public ValidationView ProduceLettersAndLabels(LoginView login, OrderLetterAndLabelEnum kind, string[] orderIds, bool showResult)
        {
            ValidationView right = login.CheckRight(RightPrefix + ".Reporting");
            if (!right.Value)
            {
                return right;
            }
            if (orderIds == null || orderIds.Length == 0)
            {
                return new ValidationView(false, kind + ": no order to produce.");
            }
            LetterConfigurationView configuration = LetterServiceManager.MyInstance.GetLetterConfiguration();
            bool mail = kind == OrderLetterAndLabelEnum.EMailDelivery || kind == OrderLetterAndLabelEnum.EMailNoConformity;
            bool produced = kind == OrderLetterAndLabelEnum.DeliveryLetter ? configuration.ProduceReservationLetter
                : kind == OrderLetterAndLabelEnum.NoConformityLetter ? configuration.ProduceNonconformityLetter
                : kind == OrderLetterAndLabelEnum.ReservationLabel ? configuration.ProduceLabel
                : kind == OrderLetterAndLabelEnum.EMailDelivery ? configuration.ProduceReservationMail
                : kind == OrderLetterAndLabelEnum.EMailNoConformity && configuration.ProduceNonConformityMail;
            string template = kind == OrderLetterAndLabelEnum.DeliveryLetter ? configuration.ReservationLetterTemplate
                : kind == OrderLetterAndLabelEnum.NoConformityLetter ? configuration.NonconformityLetterTemplate
                : kind == OrderLetterAndLabelEnum.ReservationLabel ? configuration.LabelTemplate
                : kind == OrderLetterAndLabelEnum.EMailDelivery ? configuration.ReservationMailTemplate : configuration.NonConformityMailTemplate;
            string printer = kind == OrderLetterAndLabelEnum.ReservationLabel ? configuration.LabelPrinter : configuration.LetterPrinter;
            string subject = kind == OrderLetterAndLabelEnum.EMailDelivery ? configuration.ReservationMailSubject : configuration.NonConformityMailSubject;
            if (!produced)
            {
                return new ValidationView(false, kind + ": the letter configuration does not produce it.");
            }
            if (!File.Exists(template ?? ""))
            {
                return new ValidationView(false, kind + ": no template " + template);
            }
            string text = File.ReadAllText(template);
            string folder = Path.Combine(ServerData.RuntimeFolder, "out");
            Directory.CreateDirectory(folder);
            string file = Path.Combine(folder, kind + (mail ? "" : "-" + printer) + "-" + DateTime.Now.ToString("yyyyMMdd-HHmmss-fff") + (mail ? ".eml" : ".txt"));
            using (StreamWriter writer = new StreamWriter(file))
            {
                foreach (string id in orderIds)
                {
                    OrderView order = Stored<OrderView>(id);
                    if (order == null)
                    {
                        continue;
                    }
                    B2CCustomerView customer = B2CCustomerServiceManager.MyInstance.Stored<B2CCustomerView>(order.B2CCustomerId);
                    if (mail)
                    {
                        writer.WriteLine("From: " + EMailServiceManager.MyInstance.GetEMailConfiguration().Sender);
                        writer.WriteLine("To: " + (customer == null ? "" : customer.EMail));
                        writer.WriteLine("Subject: " + Fill(subject ?? "", order, customer));
                        writer.WriteLine();
                    }
                    writer.WriteLine(Fill(text, order, customer));
                }
            }
            return new ValidationView(true, showResult ? kind + ": " + orderIds.Length + " order(s) written to " + file : null);
        }

        /// <summary>The text with {Order}, {Customer} and {field} filled in: the order's reference,
        /// the customer's name, the field of that name of the order, else of its customer.</summary>
        private static string Fill(string text, OrderView order, B2CCustomerView customer)
        {
            return System.Text.RegularExpressions.Regex.Replace(text, @"\{(\w+)\}", m =>
            {
                string name = m.Groups[1].Value;
                if (name == "Order" || name == "Customer")
                {
                    return name == "Order" ? order.InternalReference : customer == null ? "" : customer.StringRepresentation;
                }
                System.Reflection.PropertyInfo field = typeof(OrderView).GetProperty(name);
                object value = field == null ? null : field.GetValue(order, null);
                field = typeof(B2CCustomerView).GetProperty(name);
                if ((value == null || value as string == "") && field != null && customer != null)
                {
                    value = field.GetValue(customer, null);
                }
                return Convert.ToString(value);
            });
        }
    }
}

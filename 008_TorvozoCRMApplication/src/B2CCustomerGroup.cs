/*
 * Declares the customer-group kind of BasicB2CCustomer, which adds nothing and passes every
 * constructor argument straight to the base.
 */
using Torvozo.CRMServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    /// <summary>A group of customers (a family, a party).</summary>
    internal class B2CCustomerGroup : BasicB2CCustomer
    {
        public B2CCustomerGroup(IWindowManager windowManagerOwner, LoginView login, B2CCustomerView b2cCustomerView, bool isObjectCreating)
            : base(windowManagerOwner, login, b2cCustomerView, isObjectCreating)
        {
        }
    }
}

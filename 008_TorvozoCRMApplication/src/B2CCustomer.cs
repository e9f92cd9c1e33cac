/*
 * Declares the private-customer kind of BasicB2CCustomer, which adds nothing and passes every
 * constructor argument to the base.
 */
using Torvozo.CRMServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    /// <summary>A private customer.</summary>
    internal class B2CCustomer : BasicB2CCustomer
    {
        public B2CCustomer(IWindowManager windowManagerOwner, LoginView login, B2CCustomerView b2cCustomerView, bool isObjectCreating)
            : base(windowManagerOwner, login, b2cCustomerView, isObjectCreating)
        {
        }
    }
}

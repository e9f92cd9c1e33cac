using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Object pad of the groups that a customer (the child, when one is given) can be linked to as parents.
    /// </summary>
    public class B2CParentsObjectPadWindowManager : B2CCustomerObjectPadWindowManager
    {
        private TypeDisplay[] _handledTypes;

        public B2CParentsObjectPadWindowManager(LoginView login, string childId)
            : base(login, true)
        {
        }

        public override TypeDisplay[] HandledTypes
        {
            get
            {
                if (_handledTypes == null)
                {
                    _handledTypes = new TypeDisplay[] { HelperClass.B2CCustomerGroupTypeDisplay };
                }
                return _handledTypes;
            }
        }

        public override TypeDisplay MyTypeDisplay
        {
            get { return HelperClass.B2CCustomerGroupTypeDisplay; }
        }
    }
}

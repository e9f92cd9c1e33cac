using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Object pad of the customers that a group (the parent, when one is given) can take as members.
    /// </summary>
    public class B2CChildrenObjectPadWindowManager : B2CCustomerObjectPadWindowManager
    {
        private TypeDisplay[] _handledTypes;

        public B2CChildrenObjectPadWindowManager(LoginView login, string parentId)
            : base(login, false)
        {
        }

        public override TypeDisplay[] HandledTypes
        {
            get
            {
                if (_handledTypes == null)
                {
                    _handledTypes = new TypeDisplay[] { HelperClass.B2CCustomerSimpleTypeDisplay };
                }
                return _handledTypes;
            }
        }

        public override TypeDisplay MyTypeDisplay
        {
            get { return HelperClass.B2CCustomerSimpleTypeDisplay; }
        }
    }
}

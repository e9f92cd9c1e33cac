// Stand-in of the CRM server (Torvozo.CRMServices): families. Keeps what it is given and checks the
// login's rights ("Family.<function>").
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    public class FamilyServiceManager : ObjectPadServiceManager
    {
        public static readonly FamilyServiceManager MyInstance = new FamilyServiceManager();

        protected override string RightPrefix
        {
            get { return "Family"; }
        }

        protected override string Represent(BaseView view)
        {
            return ((FamilyView)view).Name;
        }

        public FamilyView CreateNewFamily(LoginView login, string name)
        {
            if (!GetObjectPadRight(login, ObjectPadFunctionEnum.Create).Value)
            {
                return null;
            }
            FamilyView family = new FamilyView();
            family.Name = name;
            return CreateNew(family);
        }
    }
}

// TorvoZo.Resources.CashDeskServices: the cash-desk services' own icons and images.
namespace TorvoZo.Resources.CashDeskServices
{
    public class ResourceAccessor : ResourceAccessorNew
    {
        public static readonly new ResourceAccessor MyInstance = new ResourceAccessor();

        private ResourceAccessor()
        {
        }
    }
}

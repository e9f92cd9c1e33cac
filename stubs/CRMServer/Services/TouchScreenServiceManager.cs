// Stand-in of the CRM server (Torvozo.Services): whether the cash desk runs with a touch screen.
namespace Torvozo.Services
{
    public class TouchScreenServiceManager
    {
        public static readonly TouchScreenServiceManager MyInstance = new TouchScreenServiceManager();

        /// <summary>Set by the host: true on a touch-screen cash desk.</summary>
        public bool TouchScreen { get; set; }

        public ValidationView GetTouchScreenRight()
        {
            return new ValidationView(TouchScreen);
        }
    }
}

// Stand-in of the CRM server (Torvozo.Services): the answer to a right check or an update.
namespace Torvozo.Services
{
    public class ValidationView
    {
        public ValidationView(bool value)
            : this(value, null)
        {
        }

        public ValidationView(bool value, string message)
        {
            Value = value;
            Message = message;
        }

        public bool Value { get; set; }
        public string Message { get; set; }
    }
}

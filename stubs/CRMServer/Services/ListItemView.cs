// Stand-in of the CRM server (Torvozo.Services): one entry of a value list.
namespace Torvozo.Services
{
    public class ListItemView : BaseView
    {
        public ListItemView(string id, string text)
        {
            Id = id;
            StringRepresentation = text;
        }

        public string Text
        {
            get { return StringRepresentation; }
        }
    }
}

// Torvozo.Application.CustomTextBase: the default look of texts in the applications.
using System.Drawing;

namespace Torvozo.Application.CustomTextBase
{
    public static class DefaultCustomText
    {
        public static readonly Font Font = new Font(FontFamily.GenericSansSerif, 10f);
    }
}

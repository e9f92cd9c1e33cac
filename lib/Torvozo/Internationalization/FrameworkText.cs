// Torvozo.Internationalization: the texts of the framework's own windows (Torvozo.msg, section [2]).
namespace Torvozo.Internationalization
{
    internal enum FrameworkText
    {
        /// <summary>
        /// Ok is 1 and each later member counts up by one, so Cancel is 2 and Back is 8; these
        /// numbers are the ids looked up.
        /// </summary>
        Ok = 1, Cancel, New, Open, Delete, DeleteQuestion, MandatoryDataMissing, Back, Skip, Next, Finish, Add, Search,
        Capture, Photo, NoMailServer, InvalidMailSender,
    }

    internal static class FrameworkTexts
    {
        public static string Get(FrameworkText text)
        {
            // Reads the Torvozo message file; an id missing from that section yields an empty
            // string.
            return LocalizedText.MyInstance.GetLocalizedText("Torvozo", 2, (int)text);
        }
    }
}

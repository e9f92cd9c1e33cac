// Torvozo.Application: helpers that the applications share: the message boxes of validations and
// questions (asked of the window manager's host), the list control of a list attribute, and the
// e-mail configuration check.
using Torvozo.Helpers;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using Torvozo.Internationalization;

namespace Torvozo.Application
{
    public static class HelperClass
    {
        /// <summary>Shows the message of a validation (nothing when there is none).</summary>
        public static void ShowValidationViewMessage(IWindowManager owner, ValidationView validation)
        {
            ShowValidationViewMessage(owner, validation, null);
        }

        /// <summary>Shows the message of a validation under a header; a refused validation shows
        /// as a warning.</summary>
        public static void ShowValidationViewMessage(IWindowManager owner, ValidationView validation, string header)
        {
            if (owner == null || validation == null || string.IsNullOrEmpty(validation.Message))
            {
                return;
            }
            StandardMessageBoxEventArgs e = GetStandardMessageBoxEventArgs(validation.Message, header ?? string.Empty);
            e.Parameters.StandardMessageBoxIcon = validation.Value ? StandardMessageBoxIcon.Information : StandardMessageBoxIcon.Warning;
            owner.ShowStandardMessageBox(e);
        }

        public static void ShowInformationMessageBox(IWindowManager owner, string text, string caption)
        {
            StandardMessageBoxEventArgs e = GetStandardMessageBoxEventArgs(text, caption);
            e.Parameters.StandardMessageBoxIcon = StandardMessageBoxIcon.Information;
            owner.ShowStandardMessageBox(e);
        }

        /// <summary>Asks a yes/no question; returns Yes or No (No when nobody answers).</summary>
        public static StandardMessageBoxButtons ShowQuestionMessageBox(IWindowManager owner, string text, string caption)
        {
            StandardMessageBoxEventArgs e = GetStandardMessageBoxEventArgs(text, caption);
            e.Parameters.StandardMessageBoxIcon = StandardMessageBoxIcon.Question;
            e.Parameters.StandardMessageBoxButtons = StandardMessageBoxButtons.YesNo;
            e.Result = StandardMessageBoxButtons.No;
            return owner.ShowStandardMessageBox(e);
        }

        public static StandardMessageBoxEventArgs GetStandardMessageBoxEventArgs(string text, string caption)
        {
            return new StandardMessageBoxEventArgs(text, caption);
        }

        /// <summary>The control manager that edits a list attribute (its Value is the ListItem chosen).</summary>
        public static IListDataControlManager GetListAttributeTypeViewControlManager(ListAttributeTypeView listAttribute)
        {
            return new ListDataControlManager(listAttribute);
        }

        /// <summary>A mail can be sent when a server and a valid sender are set.</summary>
        public static ValidationView ValidateEMailConfiguration(EMailConfigurationView configuration)
        {
            if (configuration == null || string.IsNullOrEmpty(configuration.SmtpServer))
            {
                return new ValidationView(false, FrameworkTexts.Get(FrameworkText.NoMailServer));
            }
            if (!EMailHelper.IsEmailAddress(configuration.Sender))
            {
                return new ValidationView(false, FrameworkTexts.Get(FrameworkText.InvalidMailSender));
            }
            return new ValidationView(true);
        }
    }
}

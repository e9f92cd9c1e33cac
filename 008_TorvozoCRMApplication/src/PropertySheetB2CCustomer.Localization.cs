/*
 * Declares, inside the B2C customer property sheet class, a private enum that pairs each label the
 * sheet can show with a message literal through the LocalizationCore attribute. Every member
 * carries exactly one such attribute. The member names the piece of text, and the attribute
 * chooses which message supplies it. Most values are implicit and count up from zero, but two
 * explicit assignments leave gaps in the numbering. The using directive brings in the namespace
 * where the attribute and the literal set are referenced from.
 */
using Torvozo.Internationalization;

namespace Torvozo.CRMApplication
{
    #region class PropertySheetB2CCustomer
    /// <summary>
    /// Class which represents a property sheet for B2CCustomer in the CRM application.
    /// </summary>
    internal partial class PropertySheetB2CCustomer : Torvozo.Application.PropertySheetControl
    {
        /// <summary>
        /// Because the enum is nested with no access modifier, it is private to the class. Its
        /// numeric values run from 0 to 51, with 32 and 40 left unused.
        /// </summary>
        enum LocalizationEnum
        {
            /// <summary>
            /// Features takes the value 0, and each implicit member after it adds one, so Country
            /// ends at 31.
            /// </summary>
            [LocalizationCore(MessageDataLiteral.Features)]
            Features,
            [LocalizationCore(MessageDataLiteral.SaleHistory)]
            SaleHistory,
            [LocalizationCore(MessageDataLiteral.RideHistory)]
            RideHistory,
            [LocalizationCore(MessageDataLiteral.Personal_Informations)]
            PersonalInformations,
            [LocalizationCore(MessageDataLiteral.Contact_Informations)]
            ContactInformations,
            [LocalizationCore(MessageDataLiteral.Mailing)]
            Mailing,
            [LocalizationCore(MessageDataLiteral.Photo)]
            Photo,
            /// <summary>
            /// Member names do not always match their literals, as here with General or with Phone
            /// using Home_Phone. When tracing where a text comes from, read the attribute rather
            /// than the member name.
            /// </summary>
            [LocalizationCore(MessageDataLiteral.General)]
            GeneralInformations,
            [LocalizationCore(MessageDataLiteral.Identity)]
            Identity,
            [LocalizationCore(MessageDataLiteral.Address)]
            Address,
            [LocalizationCore(MessageDataLiteral.Name)]
            Name,
            [LocalizationCore(MessageDataLiteral.First_Name)]
            FirstName,
            [LocalizationCore(MessageDataLiteral.Birth_Date)]
            BirthDate,
            [LocalizationCore(MessageDataLiteral.Nationality)]
            Nationality,
            [LocalizationCore(MessageDataLiteral.Kind)]
            Kind,
            [LocalizationCore(MessageDataLiteral.Female)]
            Female,
            [LocalizationCore(MessageDataLiteral.Male)]
            Male,
            [LocalizationCore(MessageDataLiteral.Home_Phone)]
            Phone,
            [LocalizationCore(MessageDataLiteral.Mobile_Phone)]
            MobilePhone,
            [LocalizationCore(MessageDataLiteral.Fax)]
            Fax,
            [LocalizationCore(MessageDataLiteral.Email)]
            EMail,
            [LocalizationCore(MessageDataLiteral.Internal_Ref)]
            InternalRef,
            [LocalizationCore(MessageDataLiteral.External_Ref)]
            ExternalRef,
            [LocalizationCore(MessageDataLiteral.Authorized)]
            Authorized,
            [LocalizationCore(MessageDataLiteral.Heading)]
            Heading,
			[LocalizationCore(MessageDataLiteral.B2CCustomer)]
            B2BCustomer,
            [LocalizationCore(MessageDataLiteral.B2C_Type)]
            B2CType,
            [LocalizationCore(MessageDataLiteral.ID_Type)]
            IdentityType,
            [LocalizationCore(MessageDataLiteral.ID_No)]
            IdentityNumber,
            [LocalizationCore(MessageDataLiteral.Zip_Code)]
            ZipCode,
            [LocalizationCore(MessageDataLiteral.Town)]
            Town,
            [LocalizationCore(MessageDataLiteral.Country)]
            Country,
						/// <summary>
						/// Cards is pinned to 33, so 32 is skipped and Unknown through
						/// FiliationBond take 34 to 39. Inserting two members above Cards would
						/// push Country to 33 and give a second member the same value.
						/// </summary>
						[LocalizationCore(MessageDataLiteral.Cards)]
            Cards = 33,
						[LocalizationCore(MessageDataLiteral.UnknownCustomer)]
            Unknown,
            [LocalizationCore(MessageDataLiteral.OrderHistory)]
            OrderHistory,
            [LocalizationCore(MessageDataLiteral.Family)]
            Family,
            [LocalizationCore(MessageDataLiteral.Status)]
            Status,
            [LocalizationCore(MessageDataLiteral.Head_Of_Family)]
            FamilyHead,
            [LocalizationCore(MessageDataLiteral.FamilyMember)]
            FiliationBond,
            /// <summary>
            /// OneCardAllowed is pinned to 41 after FiliationBond at 39, so 40 is skipped and the
            /// members that follow run from 42 to 51.
            /// </summary>
            [LocalizationCore(MessageDataLiteral.OneCardAllowed)]
            OneCardAllowed = 41,
            [LocalizationCore(MessageDataLiteral.SeveralCardsAllowed)]
            SeveralCardsAllowed,
            [LocalizationCore(MessageDataLiteral.Comment)]
            Comment,
            [LocalizationCore(MessageDataLiteral.MilesHistory)]
            MilesHistory,
            [LocalizationCore(MessageDataLiteral.Groups)]
            GroupTab,
            [LocalizationCore(MessageDataLiteral.GroupParents)]
            GroupParents,
            [LocalizationCore(MessageDataLiteral.GroupChildren)]
            GroupChildren,
            [LocalizationCore(MessageDataLiteral.Usecard)]
            UseCard,
            [LocalizationCore(MessageDataLiteral.NewsLetter)]
            NewsLetter,
            [LocalizationCore(MessageDataLiteral.CommercialOffers)]
            CommercialOffers,
            /// <summary>
            /// ThidPart closes the list at 51, so a member appended after it would take 52.
            /// </summary>
            [LocalizationCore(MessageDataLiteral.ThridPart)]
            ThidPart
        }
    }
    #endregion
}

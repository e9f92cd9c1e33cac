/*
 * Offers a choice of five outputs for a set of orders: delivery letter, delivery mail,
 * non-conformity letter, non-conformity mail and labels. The constructor sets touch-screen mode,
 * window size, title, definition text and image, then fills AvailableItems with
 * LetterLabelProducible values paired with localized captions. The caller reads the user's picks
 * back from SelectedItems after the window closes. The icon and image loaded for each instance are
 * released in Dispose.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// WindowManager for producing letters or labels for a given set of orders
    /// </summary>
    public class LabelsOrderCheckListWindowManager : CheckListWindowManager
    {
        #region Internationalization
        /// <summary>
        /// Enumeration describing the localization texts
        /// </summary>
        private enum LocalizationEnum
        {
            /// <summary>
            /// No explicit values are given, so these number from 0 (title) to 6 (labels) and are
            /// passed as text numbers within domain 22.
            /// </summary>
            ChoiceCheckListTitle,
            ChoiceCheckListDefinitionText,
            Choice_DeliveryLetter,
            Choice_NoConformityLetter,
            Choice_DeliveryMail,
            Choice_NoConformityMail,
            Choice_Labels
        }

        private const int _cLocalizationDomain = 22;

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }
        #endregion

        #region Members
        /// <summary>
        /// Loaded when each instance is created and used as the title icon and definition image.
        /// Both are disposed in Dispose.
        /// </summary>
        Icon _defaultIcon = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Objects.LetterLabel", 32, 32);
        Image _defaultImage = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Objects.LetterLabel", 32, 32);
        #endregion

        #region Construction and initialization/finalization
        /// <summary>
        /// Constructor
        /// </summary>
        public LabelsOrderCheckListWindowManager()
        {
            // The right is used only when the call yields a ValidationView. A null or other result
            // turns touch-screen mode on.
            if (TouchScreenServiceManager.MyInstance.GetTouchScreenRight() is Torvozo.Services.ValidationView touchScreenRight)
            {
                this.UseTouchScreenExtension = touchScreenRight.Value;
            }
            else
            {
                this.UseTouchScreenExtension = true;
            }
            this.Size = PresentationLayerHelper.cSecondaryWindowSmallSize;

            this.TitleIcon = _defaultIcon;
            string titleText = FindMessage(LocalizationEnum.ChoiceCheckListTitle);
            // An empty or missing lookup leaves the base class title unchanged. The definition
            // text below follows the same rule.
            if (!String.IsNullOrEmpty(titleText))
            {
                this.TitleText = titleText;
            }

            this.ControlHeader = String.Empty;
            string definitionText = FindMessage(LocalizationEnum.ChoiceCheckListDefinitionText);
            if (!String.IsNullOrEmpty(definitionText))
            {
                this.DefinitionText = definitionText;
            }

            this.DefinitionImage = _defaultImage;

            // Each choice ties a LetterLabelProducible value to its caption. That value is what
            // LabelsOrderObjectPadWindowManager tests to decide which output to produce.
            AvailableItems = new OneToNRelationStruct[] { 
                new OneToNRelationStruct(LetterLabelProducible.DeliveryLetter, FindMessage(LocalizationEnum.Choice_DeliveryLetter)), 
                new OneToNRelationStruct(LetterLabelProducible.DeliveryMail, FindMessage(LocalizationEnum.Choice_DeliveryMail)), 
                new OneToNRelationStruct(LetterLabelProducible.NoConformityLetter, FindMessage(LocalizationEnum.Choice_NoConformityLetter)), 
                new OneToNRelationStruct(LetterLabelProducible.NoConformityMail, FindMessage(LocalizationEnum.Choice_NoConformityMail)), 
                new OneToNRelationStruct(LetterLabelProducible.Labels, FindMessage(LocalizationEnum.Choice_Labels))
            };
        }

        #endregion

        #region IDisposable related

        #region Finalization Code
        /// <summary>
        /// Free all the resources used by this class and its ancestors
        /// </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources</param>
        protected override void Dispose(bool disposing)
        {
            // The icon and image are released only on explicit disposal. The base class then frees
            // its own resources.
            if (disposing)
            {
                _defaultIcon.Dispose();
                _defaultImage.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion
        #endregion
    }
}

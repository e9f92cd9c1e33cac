// Torvozo.Application: the window manager of a property sheet: the objects selected and the sheet
// that edits them. Accepting the window saves them, once the mandatory data are filled.
using System.Windows.Forms;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using Torvozo.Internationalization;

namespace Torvozo.Application
{
    public class PropertySheetWindowManager : SecondaryWindowManager, IPropertySheetWindowManager
    {
        private PropertySheetControl _propertySheetControl;

        public PropertySheetWindowManager(LoginView login, SecondaryWindowManager template)
            : base(template)
        {
            Login = login;
        }

        public LoginView Login { get; private set; }

        public IStorableObject[] SelectedObjects { get; set; }

        /// <summary>The sheet; setting it binds the selected objects to it.</summary>
        public PropertySheetControl PropertySheetControl
        {
            get { return _propertySheetControl; }
            set
            {
                _propertySheetControl = value;
                if (value != null)
                {
                    Size = value.Size.Width > 200 ? new System.Drawing.Size(value.Size.Width + 24, value.Size.Height + 130) : Size;
                    value.Bind(SelectedObjects);
                }
            }
        }

        public override Control GetContentControl()
        {
            return _propertySheetControl;
        }

        /// <summary>Saves the objects unless the sheet is read-only; refused while mandatory data
        /// are missing.</summary>
        public override bool FinishProcess()
        {
            if (_propertySheetControl == null || _propertySheetControl.IsReadOnly)
            {
                return true;
            }
            if (!_propertySheetControl.IsMandatoryDataFilled)
            {
                HelperClass.ShowInformationMessageBox(this, FrameworkTexts.Get(FrameworkText.MandatoryDataMissing), TitleText);
                return false;
            }
            _propertySheetControl.SaveBoundObjects();
            return true;
        }
    }
}

// TorvoZo.Windows.Forms: the base of every window manager. It holds what its window shows (title,
// definition, size) and the result, and hands requests for further windows and message boxes on to
// whoever listens (the host), or, when nobody does, to the window manager that showed it.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
    /// <summary>
    /// Every setter of the shown texts and images raises PropertyChanged, which SecondaryWindowForm
    /// listens to so that its header follows a wizard's current step.
    /// </summary>
    public class SecondaryWindowManager : ISecondaryWindowManager, INotifyPropertyChanged
    {
        private Icon _titleIcon;
        private string _titleText;
        private string _controlHeader;
        private Image _definitionImage;
        private string _definitionText;

        /// <summary>
        /// 640 by 480 is only a request: SecondaryWindowForm shrinks it to the primary screen's
        /// working area, so a 1024-wide working area keeps 640 but an 800 by 400 area gives 640 by
        /// 400.
        /// </summary>
        public SecondaryWindowManager()
        {
            Size = new Size(640, 480);
            DialogResult = DialogResult.None;
        }

        /// <summary>
        /// Chaining to this() sets the size and result defaults first; the fields are written
        /// directly, so no PropertyChanged is raised here.
        /// </summary>
        public SecondaryWindowManager(Icon titleIcon, string titleText, string controlHeader, Image definitionImage, string definitionText)
            : this()
        {
            _titleIcon = titleIcon;
            _titleText = titleText;
            _controlHeader = controlHeader;
            _definitionImage = definitionImage;
            _definitionText = definitionText;
        }

        /// <summary>A new window manager with the texts and images of this one (the shared
        /// templates of a part).</summary>
        public SecondaryWindowManager(SecondaryWindowManager template)
            : this()
        {
            // A null template keeps the defaults; the values are read through the virtual getters,
            // so a template subclass that overrides them passes on its overridden values. Owner,
            // ValidationLayout and UseTouchScreenExtension are not copied.
            if (template != null)
            {
                _titleIcon = template.TitleIcon;
                _titleText = template.TitleText;
                _controlHeader = template.ControlHeader;
                _definitionImage = template.DefinitionImage;
                _definitionText = template.DefinitionText;
                Size = template.Size;
            }
        }

        public event EventHandler<SecondaryWindowEventArgs> SecondaryWindowRequired;
        public event EventHandler<StandardMessageBoxEventArgs> StandardMessageBoxRequired;
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>The host's handlers of the requests that no window manager takes on.</summary>
        public static event EventHandler<SecondaryWindowEventArgs> HostSecondaryWindowRequired;
        /// <summary>
        /// These static events are shared by every manager and are the last stop of the routing in
        /// OnSecondaryWindowRequired and ShowStandardMessageBox.
        /// </summary>
        public static event EventHandler<StandardMessageBoxEventArgs> HostStandardMessageBoxRequired;

        /// <summary>The window manager whose window asked for this one; requests that nobody
        /// handles here go to it.</summary>
        public IWindowManager Owner { get; set; }

        public virtual Icon TitleIcon
        {
            get { return _titleIcon; }
            // The event is raised on every set, even when the value does not change.
            set { _titleIcon = value; OnPropertyChanged(new PropertyChangedEventArgs("TitleIcon")); }
        }

        public virtual string TitleText
        {
            get { return _titleText; }
            set { _titleText = value; OnPropertyChanged(new PropertyChangedEventArgs("TitleText")); }
        }

        public virtual string ControlHeader
        {
            get { return _controlHeader; }
            set { _controlHeader = value; OnPropertyChanged(new PropertyChangedEventArgs("ControlHeader")); }
        }

        public virtual Image DefinitionImage
        {
            get { return _definitionImage; }
            set { _definitionImage = value; OnPropertyChanged(new PropertyChangedEventArgs("DefinitionImage")); }
        }

        public virtual string DefinitionText
        {
            get { return _definitionText; }
            set { _definitionText = value; OnPropertyChanged(new PropertyChangedEventArgs("DefinitionText")); }
        }

        public Size Size { get; set; }

        /// <summary>
        /// SecondaryWindowForm.Show resets this to None before showing. Accept sets OK and puts it
        /// back to None when FinishProcess refuses, and closing with it still None gives OK or
        /// Cancel from the window's own result.
        /// </summary>
        public DialogResult DialogResult { get; set; }

        /// <summary>
        /// None hides the OK and Cancel buttons of SecondaryWindowForm; the default is the first
        /// member, Default.
        /// </summary>
        public SecondaryWindowForm.ValidationLayoutEnum ValidationLayout { get; set; }

        public bool UseTouchScreenExtension { get; set; }

        /// <summary>The cursor of the window that shows this manager.</summary>
        public Cursor Cursor
        {
            // Form is set only while SecondaryWindowForm.Show displays this manager, so at other
            // times the cursor comes from Cursor.Current.
            get { return Form != null ? Form.Cursor : Cursor.Current; }
            set
            {
                if (Form != null)
                {
                    Form.Cursor = value;
                }
                // Cursor.Current is set as well, so the change shows even when no window is
                // attached.
                Cursor.Current = value;
            }
        }

        /// <summary>The window that shows this manager, while it is shown.</summary>
        public Form Form { get; set; }

        public bool Disposed { get; private set; }

        /// <summary>
        /// When a request carries no control, SecondaryWindowForm.Show uses this result, and the
        /// base null leaves the window with no content.
        /// </summary>
        public virtual Control GetContentControl()
        {
            return null;
        }

        /// <summary>
        /// Returning false from an override keeps the window open after OK; the base always lets it
        /// close.
        /// </summary>
        public virtual bool FinishProcess()
        {
            return true;
        }

        public virtual void OnSecondaryWindowRequired(SecondaryWindowEventArgs e)
        {
            SecondaryWindowManager child = e.WindowManager as SecondaryWindowManager;
            // Only a child without an owner gets this one, so the first manager to forward a
            // request stays its owner, and Show uses that owner's Form as the owning window.
            if (child != null && child.Owner == null)
            {
                child.Owner = this;
            }
            // Routing stops at the first match: this instance's handlers, then the owner chain,
            // then the static host event; when none of them exists the request is dropped with
            // nothing shown.
            if (SecondaryWindowRequired != null)
            {
                SecondaryWindowRequired(this, e);
            }
            else if (Owner != null)
            {
                Owner.OnSecondaryWindowRequired(e);
            }
            else if (HostSecondaryWindowRequired != null)
            {
                HostSecondaryWindowRequired(this, e);
            }
        }

        public virtual StandardMessageBoxButtons ShowStandardMessageBox(StandardMessageBoxEventArgs e)
        {
            if (StandardMessageBoxRequired != null)
            {
                StandardMessageBoxRequired(this, e);
                // The result is whatever the handlers left in e.Result, which starts as Ok.
                return e.Result;
            }
            if (Owner != null)
            {
                return Owner.ShowStandardMessageBox(e);
            }
            if (HostStandardMessageBoxRequired != null)
            {
                HostStandardMessageBoxRequired(this, e);
            }
            // When nothing handles the box, this returns the initial Ok, so a caller cannot tell
            // an unshown box from one the user accepted.
            return e.Result;
        }

        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, e);
            }
        }

        public void Dispose()
        {
            Dispose(true);
            // Subclasses release their resources in Dispose(bool); an override that does not call
            // the base leaves Disposed false.
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            // Disposed becomes true whether disposing is true or false.
            Disposed = true;
        }
    }
}

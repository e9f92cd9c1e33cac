// TorvoZo.Windows.Forms: the window that shows a window manager: its definition (image and text) at
// the top, its control in the middle and the validation buttons.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.Internationalization;

namespace TorvoZo.Windows.Forms
{
    public class SecondaryWindowForm : Form
    {
        public enum ValidationLayoutEnum { Default, BottomBar, None, OKCancelCaptureDelete, VerticalCenterOnUserControl }

        private readonly Button _okButton = new Button();
        private readonly Button _cancelButton = new Button();

        public SecondaryWindowForm(ISecondaryWindowManager manager)
            : this(manager, null)
        {
        }

        public SecondaryWindowForm(ISecondaryWindowManager manager, Control content)
        {
            Manager = manager;
            Text = manager.TitleText;
            if (manager.TitleIcon != null)
            {
                Icon = manager.TitleIcon;
            }
            Rectangle screen = Screen.PrimaryScreen.WorkingArea;
            Size = new Size(Math.Min(manager.Size.Width, screen.Width), Math.Min(manager.Size.Height, screen.Height));
            StartPosition = FormStartPosition.CenterScreen;

            Panel header = new Panel { Dock = DockStyle.Top, Height = 44 };
            PictureBox image = new PictureBox { Image = manager.DefinitionImage, Location = new Point(6, 6), Size = new Size(32, 32), SizeMode = PictureBoxSizeMode.Zoom };
            Label definition = new Label { Text = manager.DefinitionText, Location = new Point(44, 4), Size = new Size(Width - 60, 38), Anchor = AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Top };
            header.Controls.Add(image);
            header.Controls.Add(definition);
            // The header follows the manager's definition while it is shown (a wizard's step).
            INotifyPropertyChanged notifying = manager as INotifyPropertyChanged;
            if (notifying != null)
            {
                PropertyChangedEventHandler changed = delegate
                {
                    image.Image = manager.DefinitionImage;
                    definition.Text = manager.DefinitionText;
                };
                notifying.PropertyChanged += changed;
                FormClosed += delegate { notifying.PropertyChanged -= changed; };
            }

            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 36, FlowDirection = FlowDirection.RightToLeft };
            _cancelButton.Text = FrameworkTexts.Get(FrameworkText.Cancel);
            _cancelButton.Click += delegate { Manager.DialogResult = DialogResult.Cancel; DialogResult = DialogResult.Cancel; };
            _okButton.Text = FrameworkTexts.Get(FrameworkText.Ok);
            _okButton.Click += delegate { Accept(); };
            buttons.Controls.Add(_cancelButton);
            buttons.Controls.Add(_okButton);
            if (manager.ValidationLayout == ValidationLayoutEnum.None)
            {
                buttons.Visible = false;
            }

            Controls.Add(header);
            Controls.Add(buttons);
            UserControl = content;
            CancelButton = _cancelButton;
        }

        public ISecondaryWindowManager Manager { get; private set; }

        public Control Content { get; private set; }

        /// <summary>The control shown in the window (set after construction).</summary>
        public Control UserControl
        {
            get { return Content; }
            set
            {
                if (Content != null)
                {
                    Controls.Remove(Content);
                }
                Content = value;
                if (value != null)
                {
                    value.Dock = DockStyle.Fill;
                    Controls.Add(value);
                    value.BringToFront();
                }
            }
        }

        /// <summary>The text of the accept button.</summary>
        public string AcceptButtonText
        {
            get { return _okButton.Text; }
            set { _okButton.Text = value; }
        }

        private bool _finished;

        /// <summary>Raised when the user accepts the window; a cancelled acceptance keeps it open.</summary>
        public event CancelEventHandler Accepting;

        /// <summary>Accepts the window: the manager's FinishProcess decides whether it closes.</summary>
        public void Accept()
        {
            CancelEventArgs accepting = new CancelEventArgs();
            if (Accepting != null)
            {
                Accepting(this, accepting);
            }
            if (accepting.Cancel)
            {
                return;
            }
            Manager.DialogResult = DialogResult.OK;
            if (Manager.FinishProcess())
            {
                _finished = true;
                DialogResult = DialogResult.OK;
                Close();
            }
            else if (Manager.DialogResult == DialogResult.OK)
            {
                Manager.DialogResult = DialogResult.None;
            }
        }

        private bool _jobDoneInOwnedWindow;

        /// <summary>A window that its content closes with OK finishes its manager's process too; not
        /// its owner when that content closes it as well, as the job was done in the window.</summary>
        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            if (DialogResult == DialogResult.OK && !_finished)
            {
                _finished = true;
                Manager.DialogResult = DialogResult.OK;
                SecondaryWindowForm owner = Owner as SecondaryWindowForm;
                if (owner != null)
                {
                    owner._jobDoneInOwnedWindow = true;
                }
                if (!_jobDoneInOwnedWindow)
                {
                    Manager.FinishProcess();
                }
            }
            base.OnFormClosing(e);
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            if (Manager.DialogResult == DialogResult.None)
            {
                Manager.DialogResult = DialogResult == DialogResult.OK ? DialogResult.OK : DialogResult.Cancel;
            }
            base.OnFormClosed(e);
        }

        /// <summary>Shows the window that a request describes, modal, as the host does it.</summary>
        public static DialogResult Show(IWin32Window owner, SecondaryWindowEventArgs e)
        {
            SecondaryWindowManager manager = e.WindowManager as SecondaryWindowManager;
            Control content = e.Control ?? e.WindowManager.GetContentControl();
            using (SecondaryWindowForm form = e.WindowManager is IPropertySheetWindowManager ? new PropertySheetForm(e.WindowManager, content) : new SecondaryWindowForm(e.WindowManager, content))
            {
                e.WindowManager.DialogResult = DialogResult.None;
                Torvozo.Application.ObjectPadWindowManager pad = e.WindowManager as Torvozo.Application.ObjectPadWindowManager;
                if (pad != null && !string.IsNullOrEmpty(pad.AcceptButtonText))
                {
                    form.AcceptButtonText = pad.AcceptButtonText;
                }
                if (manager != null)
                {
                    manager.Form = form;
                }
                // The window belongs to the window of the manager that asked for it.
                SecondaryWindowManager asking = manager == null ? null : manager.Owner as SecondaryWindowManager;
                Form ownerForm = (asking != null && asking.Form != null) ? asking.Form : owner as Form;
                form.ShowDialog(ownerForm != null && ownerForm != form ? ownerForm : owner);
                // An owner that the window closed meanwhile (its result set) closes now that the
                // window's own modal loop has ended.
                if (ownerForm != null && ownerForm.Modal && ownerForm.DialogResult != DialogResult.None && ownerForm.Visible)
                {
                    ownerForm.BeginInvoke((MethodInvoker)ownerForm.Close);
                }
                if (manager != null)
                {
                    manager.Form = null;
                }
                form.Controls.Remove(content);
                return e.WindowManager.DialogResult;
            }
        }
    }
}

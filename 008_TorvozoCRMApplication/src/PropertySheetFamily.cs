/*
 * Provides an edit sheet for a family's name and comment. BindProperties picks one working Family:
 * the single bound object itself, or a clone of the first when several are bound. It fills the
 * text boxes from that object. The TextChanged handlers then write edits back into it and refresh
 * the name's mandatory state. SaveBoundObjects copies the edited values to the other bound
 * families and saves all of them.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Internationalization;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Property sheet of a family: its name (mandatory; the default name is applied when it is
    /// empty) and a comment.
    /// </summary>
    internal class PropertySheetFamily : PropertySheetControl
    {
        private const int _cLocalizationDomain = 31;

        private enum LocalizationEnum
        {
            Name,
            Comment,
        }

        /// <summary>
        /// The enum value is cast to the text number within this domain, so Name asks for text 0
        /// and Comment for text 1.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        private readonly bool _isReadOnly;
        private readonly string _defaultFamilyName;
        private Family _family;

        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelName;
        private TorvoZo.Windows.Forms.MandatoryPanel mandatoryPanelName;
        private System.Windows.Forms.TextBox textBoxName;
        private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelComment;
        private System.Windows.Forms.TextBox textBoxComment;

        public PropertySheetFamily(IWindowManager windowManagerOwner, LoginView login, bool isReadOnly, bool allowNavigation, string defaultFamilyName)
            : base(login, FamilyServiceManager.MyInstance, HelperClass.FamilyTypeDisplay)
        {
            InitializeComponent();
            _isReadOnly = isReadOnly;
            _defaultFamilyName = defaultFamilyName;
            AllowItemNavigation = allowNavigation;
            massEditionLabelName.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Name), String.Empty);
            massEditionLabelComment.Text = String.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Comment), String.Empty);
            SetLabelControls(massEditionLabelName, textBoxName);
            SetLabelControls(massEditionLabelComment, textBoxComment);
        }

        public override bool IsReadOnly
        {
            get { return _isReadOnly; }
        }

        protected override void BindProperties()
        {
            // With several bound families the edits go to a clone of the first, so none of the
            // bound families change until SaveBoundObjects.
            WorkingObject = (boundObjects.Count == 1) ? (IStorableObject)boundObjects[0] : (IStorableObject)((Family)boundObjects[0]).Clone();
            _family = (Family)WorkingObject;
            // The default name fills only an empty name. With a single bound family this already
            // changes that family before any save.
            if (string.IsNullOrEmpty(_family.Name) && !string.IsNullOrEmpty(_defaultFamilyName))
            {
                _family.Name = _defaultFamilyName;
            }
            // _family is assigned before these lines because setting Text fires the TextChanged
            // handlers, which return early while _family is null.
            textBoxName.Text = _family.Name;
            textBoxComment.Text = _family.Comment;
            panelUserControl.Enabled = !_isReadOnly;
            SetMandatoriesDataFilled();
        }

        public override void SaveBoundObjects()
        {
            foreach (Family family in boundObjects)
            {
                // Only families other than the working one need copying; each receives a field
                // only while its text box is enabled.
                if (family != _family)
                {
                    if (textBoxName.Enabled) family.Name = _family.Name;
                    if (textBoxComment.Enabled) family.Comment = _family.Comment;
                }
                family.Save();
            }
        }

        private void SetMandatoriesDataFilled()
        {
            // An empty name counts as missing, even when a comment is filled in.
            bool filled = _family != null && !string.IsNullOrEmpty(_family.Name);
            mandatoryPanelName.Filled = filled;
            SetMandatoryDataFilled(filled);
        }

        private void textBoxName_TextChanged(object sender, EventArgs e)
        {
            // TextChanged can fire before BindProperties has set _family, so nothing is written
            // then.
            if (_family == null)
            {
                return;
            }
            _family.Name = textBoxName.Text;
            SetMandatoriesDataFilled();
        }

        private void textBoxComment_TextChanged(object sender, EventArgs e)
        {
            if (_family != null) _family.Comment = textBoxComment.Text;
        }

        private void InitializeComponent()
        {
            this.massEditionLabelName = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.mandatoryPanelName = new TorvoZo.Windows.Forms.MandatoryPanel();
            this.textBoxName = new System.Windows.Forms.TextBox();
            this.massEditionLabelComment = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.textBoxComment = new System.Windows.Forms.TextBox();
            this.panelUserControl.SuspendLayout();
            this.SuspendLayout();
            this.massEditionLabelName.Location = new System.Drawing.Point(12, 16);
            this.massEditionLabelName.Size = new System.Drawing.Size(120, 22);
            this.mandatoryPanelName.Location = new System.Drawing.Point(140, 12);
            this.mandatoryPanelName.Size = new System.Drawing.Size(304, 28);
            this.mandatoryPanelName.Controls.Add(this.textBoxName);
            this.textBoxName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textBoxName.TextChanged += new System.EventHandler(this.textBoxName_TextChanged);
            this.massEditionLabelComment.Location = new System.Drawing.Point(12, 52);
            this.massEditionLabelComment.Size = new System.Drawing.Size(120, 22);
            this.textBoxComment.Location = new System.Drawing.Point(142, 50);
            this.textBoxComment.Multiline = true;
            this.textBoxComment.Size = new System.Drawing.Size(300, 80);
            this.textBoxComment.TextChanged += new System.EventHandler(this.textBoxComment_TextChanged);
            this.panelUserControl.Controls.Add(this.massEditionLabelName);
            this.panelUserControl.Controls.Add(this.mandatoryPanelName);
            this.panelUserControl.Controls.Add(this.massEditionLabelComment);
            this.panelUserControl.Controls.Add(this.textBoxComment);
            this.Name = "PropertySheetFamily";
            this.Size = new System.Drawing.Size(470, 160);
            this.panelUserControl.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}

// Torvozo.Application: the object pad: a list of the objects that a service holds (limited as the pad
// says), searched by text, with its functions: create one of the handled types, open, delete. Opening
// or creating shows the object's property sheet in a window asked of the host. Accepting the pad
// hands the selected ids to its caller.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using Torvozo.Internationalization;

namespace Torvozo.Application
{
    public abstract class ObjectPadWindowManager : SecondaryWindowManager
    {
        private object[] _filteredIds = new object[0];

        protected ObjectPadWindowManager(LoginView login, ObjectPadServiceManager service, object limitation)
        {
            Login = login;
            Service = service;
            Limitation = limitation;
            SelectedIds = new object[0];
            Size = Torvozo.PresentationLayer.PresentationLayerHelper.cStandardWindowSize;
        }

        public LoginView Login { get; private set; }
        public ObjectPadServiceManager Service { get; private set; }
        public object Limitation { get; private set; }

        /// <summary>The ids chosen when the pad is accepted.</summary>
        public object[] SelectedIds { get; set; }

        /// <summary>The text that the list is searched for.</summary>
        public string SearchText { get; set; }

        /// <summary>How many objects the list shows.</summary>
        public int FilteredObjectsNumber
        {
            get { return _filteredIds.Length; }
        }

        /// <summary>Shown while the list loads.</summary>
        public string WaitingMessage { get; set; }

        public virtual string LastUpdatedObjectId { get; set; }

        public abstract TypeDisplay[] HandledTypes { get; }

        public virtual TypeDisplay MyTypeDisplay
        {
            get { return HandledTypes.Length == 1 ? HandledTypes[0] : null; }
        }

        public virtual string AcceptButtonText
        {
            get { return null; }
        }

        public override Icon TitleIcon
        {
            get { return base.TitleIcon ?? (MyTypeDisplay == null ? null : MyTypeDisplay.Icon); }
            set { base.TitleIcon = value; }
        }

        public override string TitleText
        {
            get { return base.TitleText ?? (MyTypeDisplay == null ? null : MyTypeDisplay.PluralText); }
            set { base.TitleText = value; }
        }

        public override Image DefinitionImage
        {
            get { return base.DefinitionImage ?? (MyTypeDisplay == null ? null : MyTypeDisplay.Image); }
            set { base.DefinitionImage = value; }
        }

        public override string DefinitionText
        {
            get { return base.DefinitionText ?? (MyTypeDisplay == null ? null : MyTypeDisplay.GlossaryDefinition); }
            set { base.DefinitionText = value; }
        }

        public abstract IStorableObject GetObject(object id);

        public abstract IStorableObject AddNewObject(Type objectType);

        public abstract PropertySheetControl GetPropertySheetControl(object id, out Size propertySheetSize);

        public virtual ObjectPadWindowManager GetObjectPadWindowManagerFromAttribute(ObjectPadAttributeTypeView objectPadAttribute)
        {
            return null;
        }

        /// <summary>The ids and texts of the objects that the pad shows, searched by SearchText.</summary>
        public KeyValuePair<object, string>[] GetObjects()
        {
            List<KeyValuePair<object, string>> objects = new List<KeyValuePair<object, string>>();
            foreach (string id in Service.GetObjectIds(Login, Limitation))
            {
                ShortView view = Service.GetShortView(Login, id);
                string text = view == null ? id : view.StringRepresentation ?? id;
                if (string.IsNullOrEmpty(SearchText) || text.IndexOf(SearchText, StringComparison.CurrentCultureIgnoreCase) >= 0)
                {
                    objects.Add(new KeyValuePair<object, string>(id, text));
                }
            }
            _filteredIds = objects.Select(o => o.Key).ToArray();
            return objects.ToArray();
        }

        /// <summary>Shows the property sheet of the object in a window; true when it was accepted.</summary>
        public bool OpenObject(object id)
        {
            IStorableObject storable = GetObject(id);
            return storable != null && ShowPropertySheet(storable, id);
        }

        /// <summary>Creates an object of the type and shows its sheet; the service drops an object
        /// whose sheet is cancelled before it was saved. Returns the new object's id, or null.</summary>
        public object CreateObject(Type objectType)
        {
            IStorableObject storable = AddNewObject(objectType);
            if (storable == null)
            {
                return null;
            }
            if (!ShowPropertySheet(storable, storable.UniqueId))
            {
                Service.DropNewObject(Login, storable.UniqueId.ToString());
                return null;
            }
            return storable.UniqueId;
        }

        /// <summary>Deletes the object after the user confirmed it.</summary>
        public void DeleteObject(object id)
        {
            IStorableObject storable = GetObject(id);
            if (storable != null && HelperClass.ShowQuestionMessageBox(this, string.Format(FrameworkTexts.Get(FrameworkText.DeleteQuestion), storable), TitleText) == StandardMessageBoxButtons.Yes)
            {
                storable.Delete();
            }
        }

        private bool ShowPropertySheet(IStorableObject storable, object id)
        {
            Size size;
            PropertySheetControl sheet = GetPropertySheetControl(id, out size);
            if (sheet == null)
            {
                return false;
            }
            TypeDisplay display = HandledTypes.FirstOrDefault(t => t.Type == storable.GetType()) ?? MyTypeDisplay;
            using (PropertySheetWindowManager window = new PropertySheetWindowManager(Login, null))
            {
                if (display != null)
                {
                    window.TitleIcon = display.Icon;
                    string text = storable.ToString();
                    window.TitleText = text.StartsWith(display.SingularText + " ") ? text : display.SingularText + " " + text;
                    window.DefinitionImage = display.Image;
                    window.DefinitionText = display.GlossaryDefinition;
                }
                window.SelectedObjects = new[] { storable };
                window.PropertySheetControl = sheet;
                window.Size = new Size(Math.Max(size.Width, sheet.Width + 24), Math.Max(size.Height, sheet.Height + 130));
                OnSecondaryWindowRequired(new SecondaryWindowEventArgs(window, sheet));
                return window.DialogResult == DialogResult.OK;
            }
        }

        public override Control GetContentControl()
        {
            return new ObjectPadControl(this);
        }
    }
}

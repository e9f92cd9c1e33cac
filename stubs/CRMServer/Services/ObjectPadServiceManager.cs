// Stand-in of the CRM server (Torvozo.Services): the service manager behind an object pad. It keeps
// the views it is given (copies, so the caller's edits reach it only through UpdateObject), checks
// the login's rights and answers from what it holds.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Torvozo.Services
{
    public abstract class ObjectPadServiceManager
    {
        private readonly Dictionary<string, BaseView> _store = new Dictionary<string, BaseView>();
        private readonly HashSet<string> _new = new HashSet<string>();
        private int _lastId;

        /// <summary>Prefix of the right names of this service ("Order" gives "Order.Create").</summary>
        protected abstract string RightPrefix { get; }

        protected internal string NewId()
        {
            return RightPrefix + "-" + (++_lastId).ToString("000000");
        }

        protected internal IEnumerable<BaseView> StoredViews
        {
            get { return _store.Values; }
        }

        protected internal T Stored<T>(string id) where T : BaseView
        {
            BaseView view;
            return (id != null && _store.TryGetValue(id, out view)) ? view as T : null;
        }

        protected internal void Store(BaseView view)
        {
            _store[view.Id] = view;
        }

        /// <summary>Stores a view just created: it stays new until UpdateObject stores it.</summary>
        protected internal void StoreNew(BaseView view)
        {
            Store(view);
            _new.Add(view.Id);
        }

        public virtual BaseView GetFullView(LoginView login, string id)
        {
            BaseView view;
            return (id != null && _store.TryGetValue(id, out view)) ? view.Copy() : null;
        }

        public virtual ShortView GetShortView(LoginView login, string id)
        {
            BaseView view = GetFullView(login, id);
            return view == null ? null : ToShortView(view);
        }

        public virtual ShortView ToShortView(BaseView view)
        {
            return new ShortView(view.Id, view.StringRepresentation, view.StringRepresentation);
        }

        /// <summary>The ids of the stored objects that the pad shows for the given limitation.</summary>
        public virtual string[] GetObjectIds(LoginView login, object limitation)
        {
            return _store.Values.Where(v => IsInLimitation(v, limitation)).Select(v => v.Id).ToArray();
        }

        protected virtual bool IsInLimitation(BaseView view, object limitation)
        {
            return true;
        }

        public ValidationView GetObjectPadRight(LoginView login, ObjectPadFunctionEnum function)
        {
            return login.CheckRight(RightPrefix + "." + function);
        }

        public virtual ValidationView GetObjectRight(LoginView login, ShortView view, ObjectFunctionEnum function)
        {
            return login.CheckRight(RightPrefix + "." + function);
        }

        /// <summary>Stores the view; an unknown id is refused.</summary>
        public virtual ValidationView UpdateObject(LoginView login, BaseView view)
        {
            ValidationView right = GetObjectRight(login, null, ObjectFunctionEnum.Update);
            if (!right.Value)
            {
                return right;
            }
            if (view == null || view.Id == null || !_store.ContainsKey(view.Id))
            {
                return new ValidationView(false, "Unknown object.");
            }
            ValidationView valid = Validate(view);
            if (valid.Value)
            {
                BaseView stored = view.Copy();
                stored.StringRepresentation = Represent(stored);
                _store[view.Id] = stored;
                _new.Remove(view.Id);
            }
            return valid;
        }

        /// <summary>The checks that a view must pass to be stored.</summary>
        protected virtual ValidationView Validate(BaseView view)
        {
            return new ValidationView(true);
        }

        protected virtual string Represent(BaseView view)
        {
            return view.StringRepresentation;
        }

        public virtual ValidationView RemoveObject(LoginView login, BaseView view)
        {
            ValidationView right = GetObjectRight(login, null, ObjectFunctionEnum.Delete);
            if (!right.Value)
            {
                return right;
            }
            if (view == null || view.Id == null || !_store.Remove(view.Id))
            {
                return new ValidationView(false, "Unknown object.");
            }
            return new ValidationView(true);
        }

        /// <summary>Drops an object that was created and never stored by UpdateObject (its sheet was
        /// cancelled): nothing saved is lost, so no right is asked.</summary>
        public virtual void DropNewObject(LoginView login, string id)
        {
            if (id != null && _new.Remove(id))
            {
                _store.Remove(id);
            }
        }

        /// <summary>Stores a copy of the view under a new id and returns it.</summary>
        public virtual BaseView DuplicateObject(LoginView login, BaseView view)
        {
            if (view == null || !GetObjectPadRight(login, ObjectPadFunctionEnum.Create).Value)
            {
                return null;
            }
            BaseView copy = view.Copy();
            copy.Id = NewId();
            copy.StringRepresentation = Represent(copy);
            Store(copy);
            return copy.Copy();
        }

        /// <summary>Stores a new view under a new id and returns a copy of it.</summary>
        protected T CreateNew<T>(T view) where T : BaseView
        {
            view.Id = NewId();
            view.StringRepresentation = Represent(view);
            StoreNew(view);
            return (T)view.Copy();
        }
    }
}

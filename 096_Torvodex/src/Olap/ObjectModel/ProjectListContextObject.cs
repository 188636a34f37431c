/*
 * Presents a project list as a context object with a single property named Text. The list's type
 * flags decide both its identity and its parent: the Global flag makes the ID global, and
 * otherwise the ID is local. Only a list with the Local flag reports the parent context it was
 * given. The object serves as its own property collection, so Properties returns this.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Torvodex.Reporting.Executor;
using Torvodex.List;
using Torvodex.Reporting.Common;
using AlnoLix.ObjectModel;
using Torvodex.Reporting.DatabaseObjectModel.List;

namespace Torvodex.Olap.ObjectModel
{
    internal class ProjectListContextObject :
        IContextObject, IContextObjectProperties
    {
        #region Fields
        private IList list;
        private ContextObjectID id;
        private List<IContextObjectProperty> properties;
        private IContextObject parentContext = null;
        #endregion
        #region Constructors
        public ProjectListContextObject(IList _list, IContextObject _parentContext)
        {
            list = _list;
            parentContext = _parentContext;
            // Example: a list whose Type includes Global gets ContextObjectType.Global together
            // with the list's ID. Any other list, including one with neither flag set, is treated
            // as Local.
            id = new ContextObjectID(((list.Type & Torvodex.List.ListType.Global) == Torvodex.List.ListType.Global) ? ContextObjectType.Global : ContextObjectType.Local, list.ID);

            properties = new List<IContextObjectProperty>(1);
            properties.Add(new ContextObjectProperty(this, "Text"));
        }
        #endregion
        #region IContextObject Members

        public ContextObjectType Type
        {
            get { return id.Type; }
        }

        public IContextObject Parent
        {
            get 
            {
                // Tested separately from the ID type: a list without the Local flag returns null
                // here even though its ID type is Local.
                if ((list.Type & ListType.Local) == ListType.Local)
                    return parentContext;
                return null;
            }
        }

        public ContextObjectID ID
        {
            get { return id; }
        }

        public string UniqueName
        {
            get { return list.UniqueName; }
        }

        public string ContextName
        {
            // Joins the full name of the namespace registered for this object's type to the list's
            // unique name with a dot.
            get { return ContextObjectNamespaces.GetNamespace(Type).FullName + "." + list.UniqueName;}
        }

        public object InnerObject
        {
            get { return list; }
        }

        #endregion

        #region IContextObjectProperties Members

        public IContextObjectProperties Properties
        {
            get { return this; }
        }

        #endregion

        #region ICollection Members

        public int Count
        {
            get { return properties.Count; }
        }

        public IContextObjectProperty this[int index]
        {
            get
            {
                // An index out of range returns null rather than throwing; with one property, only
                // index 0 is valid.
                if (index < 0 || index >= properties.Count)
                    return null;
                return properties[index];
            }
        }

        public IContextObjectProperty this[string name]
        {
            get
            {
                // Matches names without regard to case, so text finds the Text property; an
                // unknown name returns null.
                foreach (IContextObjectProperty p in properties)
                {
                    if (string.Compare(name, p.Name, true) == 0)
                        return p;
                }
                return null;
            }
        }

        #endregion

        #region IEnumerable<IContextObjectProperty> Members

        public IEnumerator<IContextObjectProperty> GetEnumerator()
        {
            return properties.GetEnumerator();
        }

        #endregion
        #region IEnumerable Members

        IEnumerator IEnumerable.GetEnumerator()
        {
            return properties.GetEnumerator();
        }

        #endregion
    }
}

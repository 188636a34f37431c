/*
 * Wraps a value with a function that turns it into a display name, which Name and ToString call on
 * every read, so getName must be non-null by then. Equality, hashing and ==/!= depend only on the
 * value, so items with equal values but different names compare equal.
 */
using System;

namespace Torvodex.Common.Tools
{
    public class NodeItem<T>
    {
        protected Func<T, string> getName;

        private T value;

        public NodeItem(T itemValue, Func<T, string> getItemName)
        {
            value = itemValue;
            getName = getItemName;
        }

        public string Name
        {
            get { return getName(value); }
        }

        public T Value
        {
            get { return value; }
        }

        public override string ToString()
        {
            return Name;
        }

        #region Overrides

        public override int GetHashCode()
        {
            return value.GetHashCode();
        }

        public override bool Equals(object obj)
        {
            var other = obj as NodeItem<T>;
            if (other == null) return false;
            return value.Equals(other.value);
        }

        /// <summary>
        /// ReferenceEquals(a,b) first covers both null and the same instance; after that, only one
        /// null can remain.
        /// </summary>
        public static bool operator ==(NodeItem<T> a, NodeItem<T> b)
        {
            if (ReferenceEquals(a,b)) return true;
            if (ReferenceEquals(a,null) || ReferenceEquals(b,null)) return false;
            return a.Equals(b);
        }

        public static bool operator !=(NodeItem<T> a, NodeItem<T> b)
        {
            return !(a == b);
        }

        #endregion
    }
}

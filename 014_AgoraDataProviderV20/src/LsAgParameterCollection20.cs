/*
 * Holds a command's parameters in a List<LsAgParameter20>. Add, AddRange, Insert, Remove,
 * Contains(object) and IndexOf(object) first compare the value's runtime type by full name with
 * LsAgParameter20, so only instances of exactly that type are accepted and anything else throws.
 * Name lookups compare with ==, so they are case-sensitive, and when names repeat the first match
 * wins.
 */
using System;
using System.Collections;
using System.Data.Common;
using System.Collections.Generic;

namespace Agora.DataProvider.V20
{
    public class LsAgParameterCollection20 : DbParameterCollection
    {
        private List<LsAgParameter20> list = new List<LsAgParameter20>();

        #region members

        public override int Add(object value)
        {
            // A null value fails at GetType with a NullReferenceException before the type test
            // runs.
            if (value.GetType().FullName != typeof(LsAgParameter20).FullName)
            {
                throw (new Exception("Invalid Parameter Type"));
            }
            list.Add((LsAgParameter20)value);
            // Returns the index of the added item.
            return list.Count - 1;
        }

        public override void AddRange(Array values)
        {
            // Elements before a rejected one stay added; the loop stops at the first invalid
            // element without undoing the earlier adds.
            foreach (object o in values)
            {
                if (o.GetType().FullName != typeof(LsAgParameter20).FullName)
                {
                    throw (new Exception("Invalid Parameter Type"));
                }
                list.Add((LsAgParameter20)o);
            }
        }

        public override void Clear()
        {
            list.Clear();
        }

        public override bool Contains(string value)
        {
            for (int i = 0; i < list.Count; i++)
            {
                if (list[i].ParameterName == value)
                    return true;
            }
            return false;
        }

        public override bool Contains(object value)
        {
            if (value.GetType().FullName != typeof(LsAgParameter20).FullName)
            {
                throw (new Exception("Invalid Parameter Type"));
            }
            return list.Contains((LsAgParameter20)value);
        }

        public override void CopyTo(Array array, int index)
        {
            // A null target array is ignored rather than rejected.
            if (array == null) return;
            ((ICollection)list).CopyTo(array, index);
        }

        public override int Count
        {
            get { return list.Count; }
        }

        public override IEnumerator GetEnumerator()
        {
            return list.GetEnumerator();
        }

        /// <summary>
        /// Returns null when no parameter has exactly that name.
        /// </summary>
        protected override DbParameter GetParameter(string parameterName)
        {
            for (int i = 0; i < list.Count; i++)
            {
                if (list[i].ParameterName == parameterName)
                    return list[i];
            }
            return null;
        }

        protected override DbParameter GetParameter(int index)
        {
            if (index < 0 || index > list.Count)
            {
                throw new Exception("Index out of bounds.");
            }
            return list[index];
        }

        public override int IndexOf(string parameterName)
        {
            for (int i = 0; i < list.Count; i++)
            {
                if (list[i].ParameterName == parameterName)
                    return i;
            }
            return -1;
        }

        public override int IndexOf(object value)
        {
            if (value.GetType().FullName != typeof(LsAgParameter20).FullName)
            {
                throw (new Exception("Invalid Parameter Type"));
            }
            return list.IndexOf((LsAgParameter20)value);
        }

        public override void Insert(int index, object value)
        {
            if (value.GetType().FullName != typeof(LsAgParameter20).FullName)
            {
                throw (new Exception("Invalid Parameter Type"));
            }
            // As with List.Insert, an index equal to Count appends at the end.
            list.Insert(index, (LsAgParameter20)value);
        }

        public override bool IsFixedSize
        {
            get { return false; }
        }

        public override bool IsReadOnly
        {
            get { return false; }
        }

        public override bool IsSynchronized
        {
            get { return true; }
        }

        public override void Remove(object value)
        {
            if (value.GetType().FullName != typeof(LsAgParameter20).FullName)
            {
                throw (new Exception("Invalid Parameter Type"));
            }

            list.Remove((LsAgParameter20)value);
        }

        public override void RemoveAt(string parameterName)
        {
            int index = IndexOf(parameterName);
            // Removing a name that is not present does nothing.
            if (index >= 0)
            {
                list.RemoveAt(index);
            }
        }

        public override void RemoveAt(int index)
        {
            list.RemoveAt(index);
        }

        protected override void SetParameter(string parameterName, DbParameter value)
        {
            // Replaces the first parameter with that name, and an unknown name is ignored, so this
            // never adds a parameter. The value is cast directly, so a DbParameter of another type
            // throws InvalidCastException.
            int index = IndexOf(parameterName);
            if (index >= 0)
            {
                list[index] = (LsAgParameter20)value;
            }
        }

        protected override void SetParameter(int index, DbParameter value)
        {
            if (index < 0 || index > list.Count)
            {
                throw new Exception("Index out of bounds.");
            }
            list[index] = (LsAgParameter20)value;
        }

        public override object SyncRoot
        {
            // Any read of SyncRoot throws.
            get { throw (new Exception("SyncRoot not supported by Vision")); }
        }

        #endregion        
        
    }
}

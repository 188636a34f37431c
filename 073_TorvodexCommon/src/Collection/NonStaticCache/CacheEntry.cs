/*
 * A mutable value pair holding an untyped key and value, printed by ToString as "Key = k, Value =
 * v". As a struct it is copied on assignment, so setting Key on a copy leaves the original
 * unchanged.
 */
using System;

namespace Torvodex.Common.Collection.NonStaticCache
{
    public struct CacheEntry
    {
        private object _key;
        private object _value;

        public Object Key
        {
            get { return _key; }
            set { _key = value; }
        }

        public Object Value
        {
            get { return _value; }
            set { _value = value; }
        }

        public override string ToString()
        {
            return string.Format("Key = {0}, Value = {1}", Key, Value);
        }
    }
}

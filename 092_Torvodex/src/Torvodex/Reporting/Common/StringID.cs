/*
 * Names an object by a StringIDType and a name. Two instances are equal when the types match and
 * the names match ignoring case under the current culture, and the hash code follows the same
 * rule. Name is settable and feeds the hash, so changing it while the instance is a dictionary key
 * or a set member makes the instance unfindable.
 */
using System;

namespace Torvodex.Reporting.Common
{
    public class StringID
    {
        private StringIDType _type;
        private string _name;

        public StringID(StringIDType type, string name)
        { _type = type; _name = name; }
        public StringIDType Type { get { return _type; } set { _type = value; } }
        public string Name { get { return _name; } set { _name = value; } }

        public override string ToString()
        {
            // Example: type X and name "a" give "[X]a".
            return string.Format("[{0}]{1}", _type, _name);
        }

        public override bool Equals(object obj)
        {
            return obj is StringID ? this == (StringID)obj : false;
        }

        public override int GetHashCode()
        {
            // Hashes the name without regard to case, matching the comparison used for equality.
            return StringComparer.CurrentCultureIgnoreCase.GetHashCode(_name);
        }

        public static bool operator ==(StringID a, StringID b)
        {
            if (object.ReferenceEquals(a, b))
                return true;

            if (object.ReferenceEquals(a, null) || object.ReferenceEquals(b, null))
                return false;

            // string.Compare with true uses the current culture, the same as the comparer used in
            // GetHashCode.
            if (a._type != b._type || string.Compare(a._name, b._name, true) != 0)
                return false;

            return true;
        }

        public static bool operator !=(StringID a, StringID b)
        {
            return !(a == b);
        }
    }
}

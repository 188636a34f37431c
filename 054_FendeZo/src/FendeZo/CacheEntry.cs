/*
 * Holds one key and one value as untyped objects, hidden from COM. Being a struct, each assignment
 * of a CacheEntry copies both references.
 */
using System.Runtime.InteropServices;

namespace FendeZo {
    [ComVisible(false)]
    internal struct CacheEntry {
        object _key;
        object _value;

        public object Key {
            get {
                return this._key;
            }
            set {
                this._key = value;
            }
        }
        public object Value {
            get {
                return this._value;
            }
            set {
                this._value = value;
            }
        }

        /// <summary>
        /// Formats both parts through their own ToString, for example "Key = 1, Value = x".
        /// </summary>
        public override string ToString() {
            return string.Format("Key = {0}, Value = {1}", Key, Value);
        }
    }
}

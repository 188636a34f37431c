using System;
using System.Collections;

namespace FendeZo
{
    /// <summary>How long an entry stays in a <see cref="Cache"/>.</summary>
    internal enum CacheItemLifetime
    {
        /// <summary>Kept while something else holds the value.</summary>
        Weak,
        /// <summary>Kept until the cache is cleared.</summary>
        Permanent
    }

    /// <summary>
    /// Values by key; objects are kept only while the tree holds them, permanent entries until
    /// the cache is cleared.
    /// </summary>
    internal sealed class Cache
    {
        private readonly Hashtable m_Entries = new Hashtable();

        public void Insert(object key, object value)
        {
            Insert(key, value, CacheItemLifetime.Weak);
        }

        public void Insert(object key, object value, CacheItemLifetime lifetime)
        {
            CacheEntry entry = new CacheEntry();
            entry.Key = key;
            entry.Value = lifetime == CacheItemLifetime.Permanent ? value : new WeakReference(value);
            m_Entries[key] = entry;
        }

        public object Get(object key)
        {
            object o = m_Entries[key];
            if (o == null)
                return null;
            object value = ((CacheEntry)o).Value;
            WeakReference wr = value as WeakReference;
            return wr != null ? wr.Target : value;
        }

        public void Clear()
        {
            m_Entries.Clear();
        }
    }
}

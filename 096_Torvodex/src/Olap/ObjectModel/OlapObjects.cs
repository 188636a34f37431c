using System;
using System.Collections;
using System.Collections.Generic;

namespace Torvodex.Olap.ObjectModel
{
    /// <summary>
    /// A dictionary that keeps its entries in the order they were put, and enumerates the values.
    /// </summary>
    internal class LinkedDictionary<TKey, TValue> : IEnumerable<TValue>
    {
        private readonly Dictionary<TKey, TValue> map;
        private readonly List<TKey> order = new List<TKey>();

        public LinkedDictionary()
        {
            map = new Dictionary<TKey, TValue>();
        }

        public LinkedDictionary(IEqualityComparer<TKey> comparer)
        {
            map = new Dictionary<TKey, TValue>(comparer);
        }

        public int Count
        {
            get { return order.Count; }
        }

        /// <summary>The value put under the key, or the default value when there is none.</summary>
        public TValue this[TKey key]
        {
            get
            {
                TValue value;
                map.TryGetValue(key, out value);
                return value;
            }
        }

        /// <summary>Puts the value under the key; a key put again keeps its place and gets the new value.</summary>
        public void Put(TKey key, TValue value)
        {
            if (!map.ContainsKey(key))
            {
                order.Add(key);
            }
            map[key] = value;
        }

        public bool Contains(TKey key)
        {
            return map.ContainsKey(key);
        }

        public void Clear()
        {
            map.Clear();
            order.Clear();
        }

        public event EventHandler<EventArgs> Refreshed;

        protected void OnRefreshed()
        {
            if (Refreshed != null)
            {
                Refreshed(this, EventArgs.Empty);
            }
        }

        public IEnumerator<TValue> GetEnumerator()
        {
            foreach (TKey key in order)
            {
                yield return map[key];
            }
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>
    /// A wrapper of one object of the database object model (cube, dimension, KPI …) under its
    /// parent wrapper; the metadata member provider is made on first use.
    /// </summary>
    internal abstract class OlapObject<TParentInterface, TParent, TInner> : IOlapObject
        where TParent : class, TParentInterface
        where TInner : class
    {
        protected readonly TParent parent;
        protected TInner inner;
        private OlapMetaDataMemberBase metadataProvider;

        protected OlapObject(TParent parent, TInner inner)
        {
            this.parent = parent;
            this.inner = inner;
        }

        public TParentInterface Parent
        {
            get { return parent; }
        }

        internal TParent ParentObject
        {
            get { return parent; }
        }

        internal TInner DbObject
        {
            get { return inner; }
        }

        public virtual string UniqueName
        {
            get { return Named == null ? null : Named.UniqueName; }
        }

        public virtual string DisplayName
        {
            get { return Named == null ? null : Named.Caption; }
        }

        public virtual string Description
        {
            get { return Named == null ? null : Named.Description; }
        }

        internal OlapMetaDataMemberBase MetadataProvider
        {
            get
            {
                if (metadataProvider == null)
                {
                    metadataProvider = CreateMetadataProvider();
                }
                return metadataProvider;
            }
        }

        public bool Refresh()
        {
            DoRefresh();
            if (Refreshed != null)
            {
                Refreshed(this, EventArgs.Empty);
            }
            return true;
        }

        public event EventHandler<EventArgs> Refreshed;

        protected abstract void DoRefresh();

        protected abstract OlapMetaDataMemberBase CreateMetadataProvider();

        public override string ToString()
        {
            return UniqueName;
        }

        private Torvodex.Reporting.DatabaseObjectModel.INamedDbObject Named
        {
            get { return inner as Torvodex.Reporting.DatabaseObjectModel.INamedDbObject; }
        }
    }

    /// <summary>
    /// The wrappers of the objects of one inner collection, in the order of that collection, found
    /// by unique name without regard to case; made on first use and again after Refresh.
    /// </summary>
    internal abstract class OlapObjects<TParent, TWrapper, TInner> : IEnumerable<TWrapper>
        where TWrapper : class, INamedObject
    {
        protected readonly TParent parent;
        private LinkedDictionary<string, TWrapper> items;

        protected OlapObjects(TParent parent)
        {
            this.parent = parent;
        }

        protected abstract IEnumerable<TInner> GetInnerCollection();

        protected abstract TWrapper GetWrapper(TParent parent, TInner inner);

        private LinkedDictionary<string, TWrapper> Items
        {
            get
            {
                if (items == null)
                {
                    items = new LinkedDictionary<string, TWrapper>(StringComparer.InvariantCultureIgnoreCase);
                    foreach (TInner inner in GetInnerCollection())
                    {
                        // Objects the inner collection does not hold as the expected type come as null.
                        if (inner == null)
                        {
                            continue;
                        }
                        TWrapper wrapper = GetWrapper(parent, inner);
                        items.Put(wrapper.UniqueName ?? string.Empty, wrapper);
                    }
                }
                return items;
            }
        }

        public int Count
        {
            get { return Items.Count; }
        }

        public TWrapper this[string uniqueName]
        {
            get { return uniqueName == null ? null : Items[uniqueName]; }
        }

        public TWrapper this[int index]
        {
            get { return System.Linq.Enumerable.ElementAtOrDefault(this, index); }
        }

        public bool Refresh()
        {
            items = null;
            if (Refreshed != null)
            {
                Refreshed(this, EventArgs.Empty);
            }
            return true;
        }

        public event EventHandler<EventArgs> Refreshed;

        public IEnumerator<TWrapper> GetEnumerator()
        {
            return Items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }
}

/*
 * Exposes a parameter's lookup values as a read-only typed list, fetched through the parent's
 * bridge on first access. Count, the indexer and both enumerators call OnAccess before touching
 * the list, so the bridge is asked once and later reads reuse the cached list. SourceType and
 * SourceName are not cached and read the parent's data on each call.
 */
using System;
using System.Collections.Generic;
using Bridge = Dorveren.Reporting.DataProvider.Bridge;

namespace Dorveren.Reporting.DataProvider.Implementation {
    internal class LookupValues: ILookupValues, ITypedValues {
        private ExportServiceParameter parent;
        private List<ITypedValue> values;

        public LookupValues(ExportServiceParameter _parent) {
            parent = _parent;
        }

        public LookupValueSource SourceType {
            get { return EnumConvertor.Convert(parent.Data.sourceType); }
        }
        public string SourceName {
            get { return parent.Data.sourceName; }
        }

        public int Count {
            get {
                OnAccess();
                return (values.Count);
            }
        }
        public ITypedValue this[int index] {
            get {
                OnAccess();
                // An index outside 0..Count-1, such as -1 or Count, yields null rather than
                // throwing.
                if (index < 0 || index >= values.Count)
                    return (null);
                else
                    return (values[index]);
            }
        }

        public IEnumerator<ITypedValue> GetEnumerator() {
            OnAccess();
            return (values.GetEnumerator()); 
        }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
            OnAccess();
            return (values.GetEnumerator()); 
        }

        /// <summary>
        /// Loads the list once. Values is assigned before the bridge call, so if the bridge returns
        /// null the list stays empty and later accesses do not call the bridge again.
        /// </summary>
        private void OnAccess() {
            if (values != null)
                return;

            // First time. Get bridge to retrieve lookup values & convert them
            values = new List<ITypedValue>(); 

            Bridge.ESObjectDataCollection list = parent.Bridge.GetESParameterLookupValues(
                                                          parent.ParentObject.Data, 
                                                          parent.Data, 
                                                          new Bridge.ESExecutionOption());
            if (list == null)
                return; // Nothing to do

            LookupValueSource sourceType = EnumConvertor.Convert(parent.Data.sourceType);
            TypedValue tval = null;
            foreach (Bridge.ESObjectData bval in list) {
                // The source type is read once before the loop and decides whether each entry
                // becomes a Shortcut or a TypedValue over the entry's data.
                if (sourceType == LookupValueSource.ShortcutResolver)
                    tval = new Shortcut(parent, bval);
                else if (sourceType == LookupValueSource.ExportService)
                    tval = new TypedValue(parent, bval.data);
                values.Add(tval);
            }
        }
    }
}

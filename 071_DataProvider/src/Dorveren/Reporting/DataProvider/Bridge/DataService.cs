/*
 * Plain data types passed between callers and the data service bridges. ESObjectData describes one
 * provider object with its kind, id, names and path, and ESObjectDataCollection keeps an ordered
 * list of them. The other classes carry execution options, result pages, connection settings and
 * runtime start settings. None of them does more than copy and format; conversions happen in
 * Marshaller.
 */
namespace Dorveren.Reporting.DataProvider.Bridge {

    using System;
    using System.Collections.Generic;
    using System.Collections;

    public class ESObjectData {
        /// <summary>
        /// Marshaller casts the provider's type numbers straight onto these members, so each number
        /// must stay as declared, whatever the declaration order.
        /// </summary>
        public enum Type {
            Group = 1,
            Column = 4,
            Hierarchy = 6,
            Service = 2,
            Node = 7,
            Parameter = 3,
            Dimension = 5,
            LookupValue = 10,
            NodeValue = 8,
            Shortcut = 9,
            Unknown = 0
        };

        /// <summary>
        /// Implicit values 0, 1 and 2. ToOption and ToObject cast them by number to and from the
        /// provider's sorting enum.
        /// </summary>
        public enum SortingOrder {
            None,
            Ascending,
            Descending
        }

        /// <summary>
        /// Marshaller.ToValue turns Datetime values into DateTime and the four integer kinds into
        /// long; other kinds pass through.
        /// </summary>
        public enum DataType {
            Decimal = 1,
            Datetime = 2,
            Binary = 3,
            Boolean = 4,
            TinyInteger = 5,
            SmallInteger = 6,
            Integer = 7,
            BigInteger = 8,
            Text = 9,
            Hierarchy = 10,
            Unknown = 0
        }
        public ESObjectData.Type type;
        public long id;
        public string uniqueName;
        public string displayName;
        public string description;
        public string path;
        /// <summary>
        /// Set by Marshaller.ToObject to the value of a lookup value object; null for other kinds.
        /// </summary>
        public object data;

        /// <summary>
        /// Field-by-field copy: the strings and the data reference are shared with the source
        /// object, not duplicated.
        /// </summary>
        public ESObjectData(ESObjectData other) {
            type = other.type;
            id = other.id;
            uniqueName = other.uniqueName;
            displayName = other.displayName;
            description = other.description;
            path = other.path;
            data = other.data;
        }

        public ESObjectData(ESObjectData.Type _type) {
            type = _type;
        }

        public override string ToString() {
            // For type Column and uniqueName "Amount" this gives "Column - Amount".
            return String.Format("{0} - {1}", type, uniqueName);
        }
    }

    public class ESObjectDataCollection : IEnumerable<ESObjectData> {
        List<ESObjectData> objects;

        public ESObjectDataCollection() {
            objects = new List<ESObjectData>();
        }

        public int Count {
            get { return objects.Count; }
        }

        public void Add(ESObjectData o) {
            objects.Add(o);
        }

        /// <summary>
        /// Puts the object at index 0 and shifts every existing index up by one.
        /// </summary>
        public void Insert(ESObjectData o) {
            objects.Insert(0, o);
        }

        public void Clear() {
            objects.Clear();
        }

        public ESObjectData GetItem(int index) {
            return objects[index];
        }

        #region IEnumerable Members

        public virtual IEnumerator<ESObjectData> GetEnumerator() {
            return objects.GetEnumerator();
        }

        public virtual IEnumerator GetEnumeratorOld() {
            return objects.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator() {
            return GetEnumeratorOld();
        }

        #endregion
    }

    public class SortColumn {
        public string Column;
        public ESObjectData.SortingOrder Order;
    }

    public class ESExecutionOption {
        public List<string> outputColumns;
        public List<SortColumn> sortingColumns;
        /// <summary>
        /// ToOption sends each value to the provider as an array, wrapping anything that is not
        /// already an object[].
        /// </summary>
        public Dictionary<string, object> parameters;
        public Dictionary<string, ESObjectData.DataType> parameterTypes;
        public int rowLimit;
    }

    public class ESResultPage {
        public List<string> errors;
        public List<ESObjectData.DataType> columnTypes;
        public List<List<object>> data;
        /// <summary>
        /// Set from the provider's handle by ToPage; callers pass it back to GetExecutedESPage and
        /// CloseExecutedES.
        /// </summary>
        public Int32 executedServiceHandle = 0;
        /// <summary>
        /// ToPage stores the provider's page count here and its row count in rowCount.
        /// </summary>
        public Int64 count = 0;
        public Int64 rowCount;
    }

    public class ConnectionParameters {
        public string Server;
        public int Port;
        public string Tenant;
        public string Username;
        public string Password;
        public string Ticket;
        public string CasServer;
        public int CasPort;
        public string LdapServer;
        public int LdapPort;
        /// <summary>
        /// Connect sends its Name, such as "en-US", as the locale, or null when this is unset.
        /// </summary>
        public System.Globalization.CultureInfo Language;
    }

    /// <summary>
    /// Read by BridgeLoader.Load: Version decides the check and the later bridge, and the other
    /// fields go to pmdp.Runtime.Start unchanged.
    /// </summary>
    public class BridgeParameters {
        public ProviderVersion Version;
        public string JreHome;
        public string ProviderPath;
        public int HeapMinimum;
        public int HeapMaximum;
        public int PermanentGenerationSize;
    }
}

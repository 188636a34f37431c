// Stand-in for the Java "PMDP" provider's data service (pmdp.DataService), which the native bridge holds through a
// JNI proxy: a value that refers to the provider's session object. Here the session is a managed object held by a
// GC handle, so the bridge keeps its pointer to the proxy. The session serves the repository of the provider
// folder that pmdp.Runtime was started with.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace pmdp
{
    public unsafe struct DataService
    {
        private IntPtr session;

        // new pmdp::DataService()
        public static DataService* New()
        {
            DataService* p = (DataService*)Marshal.AllocHGlobal(sizeof(DataService));
            p->session = GCHandle.ToIntPtr(GCHandle.Alloc(new Session()));
            return p;
        }

        // delete pDataService
        public static void Delete(DataService* p)
        {
            if (p == null) return;
            if (p->session != IntPtr.Zero) GCHandle.FromIntPtr(p->session).Free();
            Marshal.FreeHGlobal((IntPtr)p);
        }

        private Session S { get { return (Session)GCHandle.FromIntPtr(session).Target; } }

        public bool connect(string server, int port, string tenant, string user, string password, string ticket, string locale, List<string> errors)
        {
            return S.Connect(server, port, errors);
        }
        public void disconnect() { S.Disconnect(); }
        public List<ExportServiceObjectData> getObject(string path, ExportServiceObjectData_Type type) { return S.GetObject(path, type); }
        public List<ExportServiceObjectData> getChildObjects(long parentId, ExportServiceObjectData_Type type) { return S.GetChildObjects(parentId, type); }
        public ExportServiceObjectData refreshObject(long id) { return S.RefreshObject(id); }
        public DimensionData getDimension(string uniqueName) { return S.GetDimension(uniqueName); }
        public List<ExportServiceObjectData> getHierarchyNode(long hierarchyId, string uniqueName) { return S.GetHierarchyNode(hierarchyId, uniqueName); }
        public List<ExportServiceObjectData> getHierarchyNodes(long hierarchyId, long nodeId) { return S.GetHierarchyNodes(hierarchyId, nodeId); }
        public List<LookupValueData> getLookupValues(long serviceId, long parameterId) { return S.GetLookupValues(serviceId, parameterId); }
        public ExportServiceResultPage execute(long serviceId, ExportServiceExecutionOption option, int pageSize) { return S.Execute(serviceId, option, pageSize); }
        public ExportServiceResultPage getPage(int handle, int page) { return S.GetPage(handle, page); }
        public void closeExecution(int handle) { S.CloseExecution(handle); }
    }

    internal class Session
    {
        private class Execution
        {
            public List<List<object>> rows;
            public List<ExportServiceObjectData_DataType> types;
            public int pageSize;
        }

        private Repository repository;
        private string fileName;
        private Dictionary<int, Execution> executions = new Dictionary<int, Execution>();
        private int nextHandle = 1;

        public bool Connect(string server, int port, List<string> errors)
        {
            if (!Runtime.Started)
            {
                errors.Add("Data provider is not started.");
                return false;
            }
            fileName = Path.Combine(Runtime.ProviderPath, "repository.xml");
            if (!File.Exists(fileName))
            {
                errors.Add(string.Format("Unable to connect to server {0}:{1}.", server, port));
                return false;
            }
            repository = Repository.Load(fileName);
            return true;
        }

        public void Disconnect()
        {
            repository = null;
            executions.Clear();
        }

        private Repository Repo
        {
            get
            {
                if (repository == null) throw new InvalidOperationException("Data service is not connected.");
                return repository;
            }
        }

        private Item Get(long id)
        {
            Item item;
            return Repo.items.TryGetValue(id, out item) ? item : null;
        }

        // The groups below the root down to the object, then the object; the root itself for a null group path.
        public List<ExportServiceObjectData> GetObject(string path, ExportServiceObjectData_Type type)
        {
            Item item = Repo.Find(path, type);
            if (item == null) return null;
            if (item == Repo.root) return new List<ExportServiceObjectData> { item.data };
            List<ExportServiceObjectData> chain = new List<ExportServiceObjectData>();
            for (Item i = item; i != null && i != Repo.root; i = i.parent) chain.Insert(0, i.data);
            return chain;
        }

        public List<ExportServiceObjectData> GetChildObjects(long parentId, ExportServiceObjectData_Type type)
        {
            Item item = Get(parentId);
            return item == null ? null : item.Children(type).Select(c => c.data).ToList();
        }

        // Reads the repository again; null when the object is gone.
        public ExportServiceObjectData RefreshObject(long id)
        {
            ExportServiceObjectData old = Get(id) == null ? null : Get(id).data;
            repository = Repository.Load(fileName);
            Item item = Get(id);
            if (old == null || item == null || item.data.type != old.type || item.data.uniqueName != old.uniqueName) return null;
            return item.data;
        }

        public DimensionData GetDimension(string uniqueName)
        {
            Item item = Repo.FindDimension(uniqueName);
            return item == null ? null : (DimensionData)item.data;
        }

        // For a null name the hierarchy's virtual root node; else the nodes from the top down to the named node.
        public List<ExportServiceObjectData> GetHierarchyNode(long hierarchyId, string uniqueName)
        {
            Item h = Get(hierarchyId);
            if (h == null) return null;
            if (uniqueName == null)
            {
                return new List<ExportServiceObjectData> { new ExportServiceObjectData { type = ExportServiceObjectData_Type.NODE, id = h.data.id, uniqueName = h.data.uniqueName, displayName = h.data.displayName, description = h.data.description } };
            }
            Item node = h.Descendants().FirstOrDefault(i => i.data.uniqueName == uniqueName);
            if (node == null) return null;
            List<ExportServiceObjectData> chain = new List<ExportServiceObjectData>();
            for (Item i = node; i != h; i = i.parent) chain.Insert(0, i.data);
            return chain;
        }

        public List<ExportServiceObjectData> GetHierarchyNodes(long hierarchyId, long nodeId)
        {
            Item node = Get(nodeId);
            return node == null ? null : node.Children(ExportServiceObjectData_Type.NODE).Select(c => c.data).ToList();
        }

        // Shortcuts of the parameter, or else the distinct values of its column in the service's rows.
        public List<LookupValueData> GetLookupValues(long serviceId, long parameterId)
        {
            Item service = Get(serviceId);
            Item parameter = Get(parameterId);
            if (service == null || parameter == null) return null;
            ExportServiceParameterData p = (ExportServiceParameterData)parameter.data;
            if (p.valueSource == ExportServiceParameterData_ValueSource.SHORTCUT_RESOLVER)
            {
                return parameter.children.Select(c => (LookupValueData)c.data).ToList();
            }
            return service.rows.Select(r => r.ContainsKey(p.column) ? r[p.column] : null).Where(v => v != null).Distinct()
                .Select(v => new LookupValueData { value = v, uniqueName = Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture) }).ToList();
        }

        public ExportServiceResultPage Execute(long serviceId, ExportServiceExecutionOption option, int pageSize)
        {
            ExportServiceResultPage page = new ExportServiceResultPage();
            Item service = Get(serviceId);
            if (service == null || service.data.type != ExportServiceObjectData_Type.SERVICE)
            {
                page.errors.Add("Export service does not exist.");
                return page;
            }
            Dictionary<string, ExportServiceColumnData> columns = service.Children(ExportServiceObjectData_Type.COLUMN)
                .ToDictionary(c => c.data.uniqueName, c => (ExportServiceColumnData)c.data, StringComparer.OrdinalIgnoreCase);
            foreach (string c in option.outputColumns.Concat(option.sorting.Select(s => s.Key)))
            {
                if (!columns.ContainsKey(c)) page.errors.Add(string.Format("Column '{0}' does not exist.", c));
            }
            IEnumerable<Dictionary<string, object>> rows = service.rows;
            foreach (Item pi in service.Children(ExportServiceObjectData_Type.PARAMETER))
            {
                ExportServiceParameterData p = (ExportServiceParameterData)pi.data;
                object[] values = p.isFixed ? p.value : null;
                if (values == null) option.parameters.TryGetValue(p.uniqueName, out values);
                if (values == null || values.Length == 0)
                {
                    if (p.isMandatory) page.errors.Add(string.Format("Parameter '{0}' is mandatory.", p.uniqueName));
                    continue;
                }
                // a shortcut's name stands for its value
                values = values.Select(v => pi.children.Select(c => (LookupValueData)c.data).Where(c => Equals(c.uniqueName, v)).Select(c => c.value).DefaultIfEmpty(v).First()).ToArray();
                if (!columns.ContainsKey(p.column))
                {
                    page.errors.Add(string.Format("Parameter '{0}' filters unknown column '{1}'.", p.uniqueName, p.column));
                    continue;
                }
                rows = rows.Where(r => Conditions.Match(p, r[p.column], values)).ToList();
            }
            if (page.errors.Count > 0) return page;
            List<KeyValuePair<string, ExportServiceObjectData_SortingOrder>> sorting = option.sorting.Count > 0 ? option.sorting
                : option.outputColumns.Where(c => columns[c].sorting != ExportServiceObjectData_SortingOrder.NONE)
                    .Select(c => new KeyValuePair<string, ExportServiceObjectData_SortingOrder>(c, columns[c].sorting)).ToList();
            List<Dictionary<string, object>> result = rows.ToList();
            if (sorting.Count > 0)
            {
                Comparison<Dictionary<string, object>> compare = (a, b) =>
                {
                    foreach (var s in sorting)
                    {
                        if (s.Value == ExportServiceObjectData_SortingOrder.NONE) continue;
                        int c = Conditions.Compare(a[s.Key], b[s.Key]);
                        if (c != 0) return s.Value == ExportServiceObjectData_SortingOrder.DESCENDING ? -c : c;
                    }
                    return 0;
                };
                // OrderBy sorts stably: rows that compare equal keep their order.
                result = result.OrderBy(r => r, Comparer<Dictionary<string, object>>.Create(compare)).ToList();
            }
            if (option.rowLimit > 0 && result.Count > option.rowLimit) result = result.Take(option.rowLimit).ToList();
            Execution e = new Execution
            {
                rows = result.Select(r => option.outputColumns.Select(c => r[c]).ToList()).ToList(),
                types = option.outputColumns.Select(c => columns[c].dataType).ToList(),
                pageSize = pageSize > 0 ? pageSize : Math.Max(result.Count, 1)
            };
            int handle = -1;
            if (pageSize > 0)
            {
                handle = nextHandle++;
                executions.Add(handle, e);
            }
            return MakePage(e, handle, 0);
        }

        private static ExportServiceResultPage MakePage(Execution e, int handle, int index)
        {
            ExportServiceResultPage page = new ExportServiceResultPage();
            page.handle = handle;
            page.columnTypes = e.types;
            page.pageCount = Math.Max(1, (e.rows.Count + e.pageSize - 1) / e.pageSize);
            page.rows = e.rows.Skip(index * e.pageSize).Take(e.pageSize).ToList();
            page.rowCount = page.rows.Count;
            return page;
        }

        public ExportServiceResultPage GetPage(int handle, int index)
        {
            Execution e;
            if (!executions.TryGetValue(handle, out e)) return null;
            if (index < 0 || index * e.pageSize >= Math.Max(e.rows.Count, 1)) return null;
            return MakePage(e, handle, index);
        }

        public void CloseExecution(int handle)
        {
            executions.Remove(handle);
        }
    }
}

// Stand-in for the Java "PMDP" provider V1.1.2's data service (pmdp112.DataService). The stand-in serves both
// provider versions from the same session, so this proxy hands every call to a pmdp.DataService.
using System.Collections.Generic;

namespace pmdp112
{
    public unsafe struct DataService
    {
        private pmdp.DataService* service;

        public static DataService* New()
        {
            DataService* p = (DataService*)System.Runtime.InteropServices.Marshal.AllocHGlobal(sizeof(DataService));
            p->service = pmdp.DataService.New();
            return p;
        }

        public static void Delete(DataService* p)
        {
            if (p == null) return;
            pmdp.DataService.Delete(p->service);
            System.Runtime.InteropServices.Marshal.FreeHGlobal((System.IntPtr)p);
        }

        public bool connect(string server, int port, string tenant, string user, string password, string ticket, string locale, List<string> errors) { return service->connect(server, port, tenant, user, password, ticket, locale, errors); }
        public void disconnect() { service->disconnect(); }
        public List<pmdp.ExportServiceObjectData> getObject(string path, pmdp.ExportServiceObjectData_Type type) { return service->getObject(path, type); }
        public List<pmdp.ExportServiceObjectData> getChildObjects(long parentId, pmdp.ExportServiceObjectData_Type type) { return service->getChildObjects(parentId, type); }
        public pmdp.ExportServiceObjectData refreshObject(long id) { return service->refreshObject(id); }
        public pmdp.DimensionData getDimension(string uniqueName) { return service->getDimension(uniqueName); }
        public List<pmdp.ExportServiceObjectData> getHierarchyNode(long hierarchyId, string uniqueName) { return service->getHierarchyNode(hierarchyId, uniqueName); }
        public List<pmdp.ExportServiceObjectData> getHierarchyNodes(long hierarchyId, long nodeId) { return service->getHierarchyNodes(hierarchyId, nodeId); }
        public List<pmdp.LookupValueData> getLookupValues(long serviceId, long parameterId) { return service->getLookupValues(serviceId, parameterId); }
        public pmdp.ExportServiceResultPage execute(long serviceId, pmdp.ExportServiceExecutionOption option, int pageSize) { return service->execute(serviceId, option, pageSize); }
        public pmdp.ExportServiceResultPage getPage(int handle, int page) { return service->getPage(handle, page); }
        public void closeExecution(int handle) { service->closeExecution(handle); }
    }
}

using System;
using System.Reflection;
using System.Runtime.InteropServices;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.util
{
    /// <summary>
    /// There is no COM registry here: a class ID names the class of a loaded or referenced
    /// assembly whose Guid attribute carries it, and only then the system's own lookup.
    /// </summary>
    internal static class ComClass
    {
        internal static Type GetTypeFromCLSID(Guid clsid)
        {
            foreach (AssemblyName name in typeof(ComClass).Assembly.GetReferencedAssemblies())
            {
                try { Assembly.Load(name); } catch (Exception) { }
            }
            foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
            {
                Type[] types;
                try { types = assembly.GetTypes(); } catch (ReflectionTypeLoadException e) { types = e.Types; }
                foreach (Type type in types)
                {
                    if (type != null && type.IsClass && !type.IsAbstract && type.IsDefined(typeof(GuidAttribute), false) && type.GUID == clsid)
                    {
                        return type;
                    }
                }
            }
            return Type.GetTypeFromCLSID(clsid, true);
        }
    }
}

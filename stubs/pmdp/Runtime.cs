// Stand-in for the Java virtual machine that the native PMDP bridge starts (jvm.dll with the provider's jars on its
// class path). It checks the JVM file and the provider folder it is given and keeps the provider folder, where the
// stand-in provider reads its repository.xml.
using System.Collections.Generic;
using System.IO;

namespace pmdp
{
    public static class Runtime
    {
        private static string providerPath;

        public static bool Started { get { return providerPath != null; } }

        public static string ProviderPath { get { return providerPath; } }

        // Starts the provider once; heap sizes are taken as the JVM options -Xms/-Xmx/-XX:MaxPermSize would be.
        public static bool Start(string jvmPath, string providerFolder, int heapMinimum, int heapMaximum, int permGen, List<string> errors)
        {
            if (providerPath != null) return true;
            if (string.IsNullOrEmpty(jvmPath) || !File.Exists(jvmPath))
            {
                errors.Add(string.Format("Unable to load Java virtual machine '{0}'.", jvmPath));
                return false;
            }
            if (string.IsNullOrEmpty(providerFolder) || !Directory.Exists(providerFolder))
            {
                errors.Add(string.Format("Provider class path '{0}' does not exist.", providerFolder));
                return false;
            }
            if (heapMaximum > 0 && heapMinimum > heapMaximum)
            {
                errors.Add("Could not create the Java virtual machine: initial heap size larger than maximum heap size.");
                return false;
            }
            providerPath = providerFolder;
            return true;
        }

        public static void Stop()
        {
            providerPath = null;
        }
    }
}

/*
 * Starts and stops the pmdp runtime once per loader and hands out data service bridges that match
 * the provider version it was started with. Load checks the requested version and calls
 * pmdp.Runtime.Start. Only when that succeeds does it record the version and set the loaded flag.
 * Unload stops the runtime and resets both. CreateServiceBridge reads the recorded version, so it
 * needs a successful Load first; otherwise it adds an error and returns null.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Dorveren.Reporting.DataProvider.Bridge
{
    public class BridgeLoader
    {
        /// <summary>
        /// True only between a successful Load and the next Unload.
        /// </summary>
        bool loaded;
        /// <summary>
        /// Load, Runtime.Start and CreateServiceBridge all get or append to this one list, and
        /// nothing shown clears it.
        /// </summary>
        List<String> errors;
        ProviderVersion version;


        public BridgeLoader()
        {
            loaded = false;
            version = ProviderVersion.Unknown;
            errors = new List<string>();
        }

        public bool Loaded
        {
            // Marshals the getter's bool as a one-byte value for native callers.
            [return: MarshalAs(UnmanagedType.U1)]
            get { return loaded; }
        }

        public ProviderVersion Version
        {
            get { return version; }
        }

        public List<String> Errors
        {
            get { return errors; }
        }

        /// <summary>
        /// Starts the Java virtual machine with the provider of the requested version (pmdp.Runtime stands in for both).
        /// On failure the reasons are in Errors.
        /// </summary>
        public bool Load(BridgeParameters parameters)
        {
            // A repeated Load returns true without looking at the new parameters, so the first
            // version stays in effect.
            if (loaded) return true;
            if (parameters.Version != ProviderVersion.V112 && parameters.Version != ProviderVersion.V120)
            {
                errors.Add("The requested version of PMDP is not supported.");
                return false;
            }
            // If Start returns false, loaded and version keep their old values, so a later Load
            // tries again.
            if (!pmdp.Runtime.Start(parameters.JreHome, parameters.ProviderPath, parameters.HeapMinimum, parameters.HeapMaximum, parameters.PermanentGenerationSize, errors))
            {
                return false;
            }
            version = parameters.Version;
            loaded = true;
            return true;
        }

        public void Unload()
        {
            if (loaded)
            {
                // Stop runs only for a started runtime; the reset below happens either way.
                pmdp.Runtime.Stop();
            }
            loaded = false;
            version = ProviderVersion.Unknown;
        }

        public IDataServiceBridge CreateServiceBridge(IMessageCallback callback)
        {
            // Unknown, the value before a successful Load and after Unload, falls to the default
            // branch.
            switch (version)
            {
                case ProviderVersion.V112:
                    {
                        return new Interop.V112.DataServiceBridge(callback);
                    }
                case ProviderVersion.V120:
                    {
                        return new Interop.DataServiceBridge(callback);
                    }
                default:
                    errors.Add("The requested version of PMDP is not supported.");
                    break;
            }

            return null;
        }
    }
}

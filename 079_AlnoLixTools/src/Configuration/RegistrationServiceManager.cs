using System;
using System.Linq;
using Microsoft.Win32;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tools.Configuration
{
    /// <summary>
    /// Class used to save and load Registration Service related configurations
    /// </summary>
    internal class RegistrationServiceManager : ConfigurationManager
    {
        /// <summary>
        /// Registry path to store registration service configurations
        /// </summary>
        const string ServiceRegistryKey = @"Software\TORVODEX AG\DecisionWare Common Object Store Administration\Service Configurations";

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="parent">Configuration for the calling component</param>
        public RegistrationServiceManager(DWCoreConfiguration parent)
            : base(parent)
        {
            // Creating the key up front means the writable opens in UpdateConfiguration and
            // OnRemoveConfiguration find it.
            RegistryHelper.AssureKey(Registry.CurrentUser, ServiceRegistryKey);
        }

        /// <summary>
        /// Gets the scope of the manager
        /// </summary>
        public override ConfigurationScope Scope
        {
            get { return ConfigurationScope.Service; }
        }

        /// <summary>
        /// Loads registration service related configurations from the registry
        /// </summary>
        public override void Load()
        {
            try
            {
                using (RegistryKey key = Registry.CurrentUser.OpenSubKey(ServiceRegistryKey))
                {
                    if (key == null)
                        return;

                    // Each value name is one configuration, and its string value holds the
                    // serialized fields.
                    foreach (string name in key.GetValueNames())
                    {
                        RegistrationServiceConfiguration RegSvcConfiguration = new RegistrationServiceConfiguration(Parent, this, name, null);
                        LoadConfiguration(RegSvcConfiguration, key.GetValue(name) as string);
                        // A configuration whose Load fails is logged and still added.
                        try
                        {
                            RegSvcConfiguration.Load();
                        }
                        catch (Exception exc)
                        {
                            LOG.WriteError(exc);
                            LOG.WriteError("Error loading service configuration source {0}", name);
                        }
                        AddConfiguration(RegSvcConfiguration);
                    }
                }
            }
            catch (System.Security.SecurityException)
            {
            }
        }

        /// <summary>
        /// Writes the configuration changes back to the registry
        /// </summary>
        /// <param name="configuration">Registration service configuration</param>
        /// <param name="oldName">Previous name of an renamed configuration</param>
        internal void UpdateConfiguration(RegistrationServiceConfiguration configuration, string oldName = null)
        {
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(ServiceRegistryKey, true))
            {
                key.SetValue(configuration.Name, SaveConfiguration(configuration));

                // The new name is written before the old value is removed; false means a missing
                // old value is not an error.
                if (!string.IsNullOrEmpty(oldName))
                    key.DeleteValue(oldName, false);
            }
        }

        /// <summary>
        /// Creates a serialized string to store the configuration file
        /// </summary>
        /// <param name="configuration">Configuration to serialize</param>
        /// <returns>Serialized configuration object</returns>
        internal string SaveConfiguration(RegistrationServiceConfiguration configuration)
        {
            string userName = string.IsNullOrEmpty(configuration.AdminUserName) ? null : DWCryptographyInternal.Encrypt(configuration.AdminUserName);
            string userPassword = string.IsNullOrEmpty(configuration.AdminUserPassword) ? null : DWCryptographyInternal.Encrypt(configuration.AdminUserPassword);
            string fingerPrint = string.IsNullOrEmpty(configuration.CertificateFingerprint) ? null : DWCryptographyInternal.Encrypt(configuration.CertificateFingerprint);
            // Fields are Source;Description;user;password;fingerprint. Credentials are encrypted,
            // and empty ones become empty fields. A source or description holding ';' is written
            // escaped, with an empty sixth field to mark it.
            string source = configuration.Source, description = configuration.Description, escaped = null;
            if ((source + description).Contains(";"))
            {
                source = Uri.EscapeDataString(source ?? string.Empty);
                description = Uri.EscapeDataString(description ?? string.Empty);
                escaped = ";";
            }
            return string.Format("{0};{1};{2};{3};{4}{5}", source, description, userName, userPassword, fingerPrint, escaped);
        }

        /// <summary>
        /// Moves data from a serialized object into the configuration object
        /// </summary>
        /// <param name="configuration">Configuration to store data into</param>
        /// <param name="value">Serialized configuration object</param>
        internal void LoadConfiguration(RegistrationServiceConfiguration configuration, string value)
        {
            try
            {
                // On any failure, such as fewer than four fields or a decrypt error, it logs and
                // keeps whatever fields were already set.
                string[] data = value.Split(';');
                bool escaped = data.Length > 5;
                configuration.Source = escaped ? Uri.UnescapeDataString(data[0]) : data[0];
                configuration.Description = escaped ? Uri.UnescapeDataString(data[1]) : data[1];
                // Empty user and password become string.Empty, but an empty or absent fingerprint
                // becomes null.
                configuration.AdminUserName = string.IsNullOrEmpty(data[2]) ? string.Empty : DWCryptographyInternal.Decrypt(data[2]);
                configuration.AdminUserPassword = string.IsNullOrEmpty(data[3]) ? string.Empty : DWCryptographyInternal.Decrypt(data[3]);
                configuration.CertificateFingerprint = data.Length > 4 
                    ? string.IsNullOrEmpty(data[4]) ? null : DWCryptographyInternal.Decrypt(data[4]) 
                    : null;
            }
            catch (Exception exc)
            {
                LOG.WriteError(exc);
                LOG.WriteError("Error decoding registry value for registration service {0}", configuration.Name);
            }
        }

        /// <summary>
        /// Creates a configuration object for the method calling by the base class
        /// </summary>
        /// <param name="name">Name of the configuration file</param>
        /// <param name="path">Path part, if multiple configuration were stored into one source</param>
        /// <returns>Configuration object</returns>
        protected override Configuration CreateConfiguration(string name, string path)
        {
            return new RegistrationServiceConfiguration(Parent, this, name, path);
        }

        /// <summary>
        /// Store configuration changes in the registry
        /// </summary>
        /// <param name="configuration">Configuration to save</param>
        protected override void OnAddConfiguration(Configuration configuration)
        {
            UpdateConfiguration(configuration as RegistrationServiceConfiguration);
        }

        /// <summary>
        /// Remove configurations from the registry
        /// </summary>
        /// <param name="configuration">Configuration to remove</param>
        protected override void OnRemoveConfiguration(Configuration configuration)
        {
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(ServiceRegistryKey, true))
            {
                // false means removing a name that has no registry value is not an error.
                key.DeleteValue(configuration.Name, false);
            }
        }
    }
}

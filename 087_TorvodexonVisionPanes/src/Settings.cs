/*
 * Stores the main window's pane layout in the current user's registry. Instance stays null until
 * Init runs, and Init fixes the key path by appending Panes to the connection's registry root.
 * Each property reads or writes one named value and opens the key again on every access, so there
 * is no cache to go stale and nothing to flush. Flags are stored as 0 or 1, and sizes as
 * invariant-culture strings. A missing key, a missing value or an unparsable size gives the
 * property's default.
 */
using System;
using Microsoft.Win32;
using Torvodex.Reporting.Common;

namespace Torvodex.onVision.Panes
{
    /// <summary>
    /// The pane layout and start-up state of the onVision main window, kept per user under the
    /// application's registry root (key "Panes"). Init reads it for a connection; Dispose drops it.
    /// </summary>
    internal sealed class Settings
    {
        private static Settings instance;
        private readonly string keyPath;

        private Settings(string keyPath)
        {
            this.keyPath = keyPath;
        }

        public static Settings Instance
        {
            get { return instance; }
        }

        public static void Init(IApplicationConnection connection)
        {
            string root = connection.Parent.ApplicationInfo.RegistryRoot ?? "";
            // The trailing backslash is trimmed so the root joins cleanly: Software\A\ becomes
            // Software\A\Panes. Each call replaces the instance.
            instance = new Settings(root.TrimEnd('\\') + @"\Panes");
        }

        public static void Dispose()
        {
            instance = null;
        }

        public bool AutoCollapseReportingPanes { get { return Get("AutoCollapseReportingPanes", true); } set { Set("AutoCollapseReportingPanes", value); } }
        public bool ReportPaneExpanded { get { return Get("ReportPaneExpanded", true); } set { Set("ReportPaneExpanded", value); } }
        public bool DatabasePaneExpanded { get { return Get("DatabasePaneExpanded", false); } set { Set("DatabasePaneExpanded", value); } }
        public bool UtilityPaneExpanded { get { return Get("UtilityPaneExpanded", false); } set { Set("UtilityPaneExpanded", value); } }
        public bool ShutDownStatus { get { return Get("ShutDownStatus", false); } set { Set("ShutDownStatus", value); } }
        public double ReportPaneSize { get { return GetDouble("ReportPaneSize", 0.4); } set { Set("ReportPaneSize", value); } }
        public double DatabasePaneSize { get { return GetDouble("DatabasePaneSize", 0.3); } set { Set("DatabasePaneSize", value); } }
        public double UtilityPaneSize { get { return GetDouble("UtilityPaneSize", 0.3); } set { Set("UtilityPaneSize", value); } }

        public string LastUsedReport
        {
            get { return Read("LastUsedReport") as string ?? ""; }
            set { Write("LastUsedReport", value ?? ""); }
        }

        private bool Get(string name, bool defaultValue)
        {
            object value = Read(name);
            // Any nonzero number counts as true; a stored value that Convert.ToInt32 cannot read
            // throws.
            return value == null ? defaultValue : Convert.ToInt32(value) != 0;
        }

        private void Set(string name, bool value)
        {
            Write(name, value ? 1 : 0);
        }

        private double GetDouble(string name, double defaultValue)
        {
            object value = Read(name);
            double result;
            // Parsed with the invariant culture to match the setter, so 0.4 stored as "0.4" reads
            // back as 0.4 whatever the user's decimal separator.
            return value != null && double.TryParse(value.ToString(), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out result) ? result : defaultValue;
        }

        private void Set(string name, double value)
        {
            // The round-trip format keeps every digit, so a size reads back as exactly the same
            // double.
            Write(name, value.ToString("R", System.Globalization.CultureInfo.InvariantCulture));
        }

        private object Read(string name)
        {
            // OpenSubKey opens the key read-only and returns null while the key does not exist,
            // and each getter turns that null into its default.
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(keyPath))
            {
                return key == null ? null : key.GetValue(name);
            }
        }

        private void Write(string name, object value)
        {
            // CreateSubKey opens the key for writing and creates it on the first write.
            using (RegistryKey key = Registry.CurrentUser.CreateSubKey(keyPath))
            {
                key.SetValue(name, value);
            }
        }
    }
}

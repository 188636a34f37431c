using System.Windows.Forms;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel.onVision;

namespace Torvodex.Reporting.Forms.Settings
{
    /// <summary>A page of the settings dialog: it loads, checks and saves its settings.</summary>
    public class SettingsControl : UserControl
    {
        public virtual void LoadSettings()
        {
        }

        public virtual void SaveSettings()
        {
        }

        public virtual bool IsValid()
        {
            return true;
        }
    }
}

namespace Torvodex.Reporting.Controls
{
    /// <summary>The report the client opens at start-up; Modified tells the host to store it.</summary>
    public class StartupReportInfo
    {
        public StartupMode StartupMode { get; set; }
        public IReportBase StartReport { get; set; }
        public bool Modified { get; set; }
    }

    /// <summary>
    /// A settings page of the onVision client: the connection it works on, the catalog settings it
    /// edits and the start-up report, which the settings dialog hands it.
    /// </summary>
    public class OnVisionSettingsControl : Torvodex.Reporting.Forms.Settings.SettingsControl
    {
        public OnVisionSettingsControl()
        {
            StartupReportInfo = new StartupReportInfo();
        }

        public IApplicationConnection ApplicationConnection { get; set; }

        public IReportCatalogSettings Settings { get; set; }

        public StartupReportInfo StartupReportInfo { get; set; }
    }
}

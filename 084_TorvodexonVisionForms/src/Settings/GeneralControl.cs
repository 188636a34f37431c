// ReSharper disable once CheckNamespace
namespace Torvodex.onVision.Forms.Settings
{
  using System;
  using System.Windows.Forms;
  using DWCore.ObjectModel;
  using DWCore.Services;
  using ObjectModel;
  using Torvodex.Reporting.Common;
  using Torvodex.Reporting.Common.Extenders;
  using Torvodex.Reporting.Controls;
  using Torvodex.Reporting.ObjectModel.onVision;
  using Resources;

  /// <summary>
  /// Einstellungsseite: "Allgemein".
  /// </summary>
  public partial class GeneralControl : OnVisionSettingsControl
  {
    /// <summary>
    /// Ctor
    /// </summary>
    public GeneralControl()
    {
      // The controls are only built here. LoadSettings later connects the report browser and fills
      // every control from the settings.
      InitializeComponent();
    }

    /// <summary>
    /// Laedt die Einstellungen.
    /// </summary>
    public override void LoadSettings()
    {
      cbAutoSaveLists.Checked = Settings.SaveListsAutomatically;
      cbAutoSaveReports.Checked = Settings.SaveReportsAutomatically;
      // The getter asks the history service for the real report catalog on every read.
      cbEnableReportsHistory.Checked = HistoryEnableState;

      // Any mode other than A1 checks R1C1, and SaveSettings writes R1_C1 for it.
      if (Settings.CellReferenceMode == CellReferenceMode.A1)
      {
        rbA1.Checked = true;
      }
      else
      {
        rbR1C1.Checked = true;
      }

      // The browser must be connected and reloaded before SelectItem in the Report case can find
      // the stored start report.
      InitializeStartReportBrowser();

      switch (StartupReportInfo.StartupMode)
      {
        case StartupMode.None:
          rbStartReportNone.Checked = true;
          break;
        case StartupMode.LastOpenedReport:
          rbStartReportLastOpened.Checked = true;
          break;
        case StartupMode.Report:
          rbStartReportSelected.Checked = true;
          reportBrowserStartReport.SelectItem(StartupReportInfo.StartReport);
          break;
        default:
          // An unknown startup mode aborts loading here, so the browser's enabled state below is
          // not set.
          throw new ArgumentOutOfRangeException();
      }

      // The browser is usable only in the "selected report" mode; OnStartReportModeChanged keeps
      // this in sync after each click.
      reportBrowserStartReport.Enabled = rbStartReportSelected.Checked;
    }

    /// <summary>
    /// Initializes report browser with starup report.
    /// </summary>
    private void InitializeStartReportBrowser()
    {
      // The connection and both structure modes are set before Reload(false), so the reload uses
      // them and the browser offers single reports for selection.
      reportBrowserStartReport.ApplicationConnection = ApplicationConnection;
      reportBrowserStartReport.Document.StructureMode = ReportingStructureMode.Report;
      reportBrowserStartReport.Document.SelectionStructureMode = ReportingStructureMode.SingleReport;
      reportBrowserStartReport.Reload(false);
    }

    /// <summary>
    /// Speichert die Einstellungen.
    /// </summary>
    public override void SaveSettings()
    {
      Settings.SaveListsAutomatically = cbAutoSaveLists.Checked;
      Settings.SaveReportsAutomatically = cbAutoSaveReports.Checked;

      Settings.CellReferenceMode = rbA1.Checked ? CellReferenceMode.A1 : CellReferenceMode.R1_C1;
      HistoryEnableState = cbEnableReportsHistory.Checked;
      // Modified is set on every save, even when nothing changed.
      StartupReportInfo.Modified = true;

      // If no startup radio button is checked, StartupMode keeps its previous value.
      if (rbStartReportNone.Checked)
      {
        StartupReportInfo.StartupMode = StartupMode.None;
      }
      else if (rbStartReportLastOpened.Checked)
      {
        StartupReportInfo.StartupMode = StartupMode.LastOpenedReport;
      }
      else if (rbStartReportSelected.Checked)
      {
        StartupReportInfo.StartupMode = StartupMode.Report;
        // ActiveReport can be null here only if IsValid was skipped, because IsValid rejects the
        // selected mode without a report.
        StartupReportInfo.StartReport = reportBrowserStartReport.ActiveReport;
      }
    }

    /// <summary>
    /// Gets or sets history enable state.
    /// </summary>
    private bool HistoryEnableState
    {
      get
      {
        // The service is resolved on each get and set instead of being cached in a field.
        IHistoryAdministration historyAdministration =
          ApplicationConnection.Connection.Service<IHistoryAdministration>();

        return historyAdministration
          .IsHistoryEnabled(ApplicationConnection
                              .ReportCatalog
                              .RealReporting);
      }
      set
      {
        IHistoryAdministration historyAdministration =
          ApplicationConnection.Connection.Service<IHistoryAdministration>();

        Torvodex.Reporting.ObjectModel.onVision.IReportCatalog catalog =
          ApplicationConnection
            .ReportCatalog
            .RealReporting;

        // Enable or disable is called only when the requested state differs from the current one,
        // so saving an unchanged checkbox makes no call.
        if (historyAdministration.IsHistoryEnabled(catalog) != value)
        {
          // A failure is caught so that SaveSettings goes on. The exception is pushed onto the
          // message stack, and an error message is chosen by the requested state.
          try
          {
            if (value)
            {
              historyAdministration
                .EnableHistory(catalog);
            }
            else
            {
              historyAdministration
                .DisableHistory(catalog);
            }
          }
          catch (Exception ex)
          {
            ApplicationConnection
              .Parent
              .Messages
              .Stack.Add(ex);
            ApplicationConnection
              .Parent
              .Messages
              .Error(
                value
                  ? Strings.Error_EnableHistory
                  : Strings.Error_DisableHistory);
          }
        }
      }
    }

    /// <summary>
    /// Called, if start report mode changed.
    /// </summary>    
    private void OnStartReportModeChanged(object sender, EventArgs e)
    {
      // All three startup radio buttons route their Click event here.
      reportBrowserStartReport.Enabled = rbStartReportSelected.Checked;
    }
 
    /// <summary>
    /// Returns if inputs are valid.
    /// </summary>    
    public override Boolean IsValid()
    {
      // Input is invalid only when the selected-report mode has no active report. The error icon
      // is then placed beside the browser with 5 pixels of padding, and false is returned.
      if (rbStartReportSelected.Checked && 
        reportBrowserStartReport.ActiveReport == null)
      {
        errNoStartReport.SetError(reportBrowserStartReport, Strings.Error_NoStartReportSelected);
        errNoStartReport.SetIconPadding(reportBrowserStartReport, 5);
        return false;
      }

      return true;
    }
  }
}

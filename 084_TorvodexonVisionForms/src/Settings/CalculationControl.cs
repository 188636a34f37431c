// ReSharper disable once CheckNamespace
namespace Torvodex.onVision.Forms.Settings
{
  using System;
  using Torvodex.Reporting.Common;
  using Torvodex.Reporting.Common.Extenders;
  using Torvodex.Reporting.Controls;
  using Torvodex.Reporting.ObjectModel.onVision;
  using Resources;

  /// <summary>
  /// Einstellungsseite: "Kalkulation".
  /// </summary>
  public partial class CalculationControl : OnVisionSettingsControl
  {
    /// <summary>
    /// Perioden In Client-Cache.
    /// </summary>
    public enum PeriodTypes
    {
      /// <summary>
      /// Tage
      /// </summary>
      Days,
      /// <summary>
      /// Wochen
      /// </summary>
      Weeks,
      /// <summary>
      /// Monate
      /// </summary>
      Months
    }

    /// <summary>
    /// Ctor
    /// </summary>
    public CalculationControl()
    {
      // InitializeComponent must run first because InitializeClientCache fills the combo box it
      // creates. UpdateGui then sets the enabled state of the server-cache size controls from the
      // checkbox's initial state.
      InitializeComponent();
      InitializeClientCache();
      UpdateGui();
    }
    #region private

    /// <summary>
    /// Initialisiert den Client-Cache.
    /// </summary>
    private void InitializeClientCache()
    {
      // OnClientCacheRemoveClick casts SelectedItem to EnumNodeItem<PeriodTypes>, so every entry
      // added here must be of that type.
      cbClientCachePeriod.Items.Add(
        new EnumNodeItem<PeriodTypes>(PeriodTypes.Days, Strings.PeriodDays));
      cbClientCachePeriod.Items.Add(
        new EnumNodeItem<PeriodTypes>(PeriodTypes.Weeks, Strings.PeriodWeeks));
      cbClientCachePeriod.Items.Add(
        new EnumNodeItem<PeriodTypes>(PeriodTypes.Months, Strings.PeriodMonths));
      udClientCacheCount.Value = 1;
      // Preselecting Months gives the remove handler a selection to cast. With the count at 1, the
      // default purge targets objects older than one month.
      cbClientCachePeriod.SelectedItem = cbClientCachePeriod.FindItem<EnumNodeItem<PeriodTypes>>(x => x.Value == PeriodTypes.Months);
    }

    #endregion private

    #region event handler

    /// <summary>
    /// Laedt die Einstellungen.
    /// </summary>
    public override void LoadSettings()
    {
      // Any mode other than Automatic checks the manual button. SaveSettings maps that button to
      // OnRequest, so a load followed by a save turns every non-Automatic mode into OnRequest.
      if (Settings.CalculationMode == CalculationMode.Automatic)
      {
        rbAutoCalculate.Checked = true;
      }
      else
      {
        rbCalcManually.Checked = true;
      }

      cbClientCacheEnabled.Checked = ApplicationConnection.ReportCatalog.RealReporting.Settings.UseClientListCache;
      // Setting Checked raises CheckedChanged when the value changes, which calls UpdateGui and
      // syncs the size controls.
      cbServerCacheEnabled.Checked = ApplicationConnection.ReportCatalog.UserSettings.UseCache;
      // The stored size is copied only when the cache is on and must lie in the designer range
      // 1..512; NumericUpDown throws for values outside its range.
      if (ApplicationConnection.ReportCatalog.UserSettings.UseCache)
      {
        udServerCacheSize.Value =
          ApplicationConnection.ReportCatalog.UserSettings.CacheSize;
      }
    }

    /// <summary>
    /// Speichert die Einstellungen.
    /// </summary>
    public override void SaveSettings()
    {
      Settings.CalculationMode = rbAutoCalculate.Checked ? CalculationMode.Automatic : CalculationMode.OnRequest;

      // Loading and saving both use the client cache flag
      // UseClientListCache on the report catalog settings.
      ApplicationConnection.ReportCatalog.RealReporting.Settings.UseClientListCache = cbClientCacheEnabled.Checked;

      ApplicationConnection.ReportCatalog.UserSettings.UseCache = cbServerCacheEnabled.Checked;
      // When the cache is off the stored size is left untouched. The up-down holds whole numbers
      // from 1 to 512, so the Int32 cast is exact.
      if (cbServerCacheEnabled.Checked)
      {
        ApplicationConnection.ReportCatalog.UserSettings.CacheSize = (Int32)udServerCacheSize.Value;
      }
    }

    /// <summary>
    /// Called if client cache remove button clicked.
    /// </summary>    
    private void OnClientCacheRemoveClick(object sender, EventArgs e)
    {
      // Example: count 3 with Weeks moves the cutoff back 21 days; with Months it moves back three
      // calendar months through AddMonths.
      Decimal count = udClientCacheCount.Value;
      PeriodTypes periodType = ((EnumNodeItem<PeriodTypes>)cbClientCachePeriod.SelectedItem).Value;
      DateTime upTo = DateTime.Now;

      switch (periodType)
      {
        case PeriodTypes.Days:
          upTo = upTo.AddDays((Double)(count * (-1)));
          break;
        case PeriodTypes.Weeks:
          upTo = upTo.AddDays((Double)(count * 7 * (-1)));
          break;
        case PeriodTypes.Months:
          upTo = upTo.AddMonths((Int32)(count * (-1)));
          break;
        default:
          // Not reached while the combo box holds only the three enum entries.
          throw new ArgumentOutOfRangeException();
      }

      // The predicate gets a timestamp for each object and matches those strictly earlier than the
      // cutoff. The returned count is shown in the information message.
      Int32 cnt = ApplicationConnection.OlapSubSystem.ClientCache.RemoveUnusedObjects(
        x => x < upTo);
      ApplicationConnection.Parent.Messages.Information(Strings.ClientCacheRemovedObjectsInfo, cnt);
    }
    /// <summary>
    /// called, if server cache enabled checked changed.
    /// </summary>    
    private void OnServerCacheEnabledCheckedChanged(object sender, EventArgs e)
    {
      // Keeps the size label and up-down enabled only while the server cache checkbox is checked.
      UpdateGui();
    }

    /// <summary>
    /// Aktualisiert GUI.
    /// </summary>
    private void UpdateGui()
    {
      txServerCacheSize.Enabled = cbServerCacheEnabled.Checked;
      udServerCacheSize.Enabled = cbServerCacheEnabled.Checked;
    }
    #endregion event handler
  }
}

/*
 * Shows an options dialog with one tab per settings page, builds each page the first time its tab
 * is shown, and validates and saves those pages on OK. Each tab's Tag holds the page's wrapper.
 * ShowPage is the one place where a page is made, wired to the connection's settings and loaded.
 * The first tab is loaded in the constructor, and the others on a tab change or through Select or
 * Page. The report-pane page maps one checkbox to the single-click or double-click open mode.
 */
namespace Torvodex.onVision.Forms.Settings
{
  using System;
  using System.Collections.Generic;
  using System.Windows.Forms;
  using Torvodex.Reporting.Common;
  using Torvodex.Reporting.Controls;
  using Torvodex.Reporting.Forms.Settings;

  /// <summary>
  /// The Options dialog of the onVision client: one tab per settings page (general, calculation,
  /// report pane), each made when first shown. OK checks and saves the pages that were made.
  /// </summary>
  public sealed class SettingsForm : Form
  {
    private readonly IApplicationConnection connection;
    private readonly StartupReportInfo startupInfo;
    private readonly TabControl tabs = new TabControl();
    /// <summary>
    /// Pages are listed in tab order, and the constructor builds one tab per entry, so adding an
    /// entry here adds a tab.
    /// </summary>
    private readonly List<LazyWrapper> pages = new List<LazyWrapper>
    {
      LazyWrapper.Create<GeneralControl>(),
      LazyWrapper.Create<CalculationControl>(),
      LazyWrapper.Create<ReportPaneControl>()
    };

    public SettingsForm(IApplicationConnection connection, StartupReportInfo startupInfo)
    {
      this.connection = connection;
      this.startupInfo = startupInfo;
      Text = "Options";
      StartPosition = FormStartPosition.CenterParent;
      tabs.Dock = DockStyle.Fill;
      foreach (LazyWrapper page in pages)
      {
        // The caption is the control's type name with "Control" removed, e.g. ReportPaneControl
        // gives "ReportPane".
        TabPage tab = new TabPage(page.LazyType.Name.Replace("Control", ""));
        tab.Tag = page;
        tabs.TabPages.Add(tab);
      }
      // This also fires when Select sets SelectedTab; a repeated call is harmless because ShowPage
      // returns early for a page already made.
      tabs.SelectedIndexChanged += delegate { ShowPage(tabs.SelectedTab); };
      Button ok = new Button();
      ok.Text = "OK";
      ok.Dock = DockStyle.Bottom;
      ok.Click += Ok_Click;
      Button cancel = new Button();
      cancel.Text = "Cancel";
      cancel.Dock = DockStyle.Bottom;
      cancel.DialogResult = DialogResult.Cancel;
      // Cancel closes the dialog through its DialogResult without calling SaveSettings on any
      // page.
      CancelButton = cancel;
      Controls.Add(tabs);
      Controls.Add(ok);
      Controls.Add(cancel);
      // The first tab's page is made here so that it is loaded when the dialog opens, without
      // waiting for a tab change.
      ShowPage(tabs.TabPages[0]);
    }

    /// <summary>Shows the page of that control type.</summary>
    public void Select(Type pageType)
    {
      foreach (TabPage tab in tabs.TabPages)
      {
        // The match is on the exact type, so passing a base or derived type finds no tab.
        if (((LazyWrapper)tab.Tag).LazyType == pageType)
        {
          tabs.SelectedTab = tab;
          // The explicit call covers a tab that is already selected, where setting SelectedTab
          // raises no change event.
          ShowPage(tab);
        }
      }
    }

    /// <summary>The page of that type, made and loaded on first use.</summary>
    public SettingsControl Page(Type pageType)
    {
      foreach (TabPage tab in tabs.TabPages)
      {
        if (((LazyWrapper)tab.Tag).LazyType == pageType)
        {
          // The page is made and loaded before it is returned, so callers always get a wired
          // control; if no tab has the type, the result is null.
          ShowPage(tab);
          return ((LazyWrapper)tab.Tag).Lazy.Value;
        }
      }
      return null;
    }

    private void ShowPage(TabPage tab)
    {
      LazyWrapper page = (LazyWrapper)tab.Tag;
      // Only the first visit wires and loads a page, so later visits keep whatever the user has
      // edited.
      if (page.Lazy.IsValueCreated)
        return;
      SettingsControl control = page.Lazy.Value;
      OnVisionSettingsControl onVisionControl = control as OnVisionSettingsControl;
      if (onVisionControl != null)
      {
        // Connection, settings and startup info are set before LoadSettings, because LoadSettings
        // reads Settings (ReportPaneControl does).
        onVisionControl.ApplicationConnection = connection;
        onVisionControl.Settings = connection.ReportCatalog.RealReporting.Settings;
        onVisionControl.StartupReportInfo = startupInfo;
      }
      control.Dock = DockStyle.Fill;
      tab.Controls.Add(control);
      control.LoadSettings();
    }

    private void Ok_Click(object sender, EventArgs e)
    {
      // Every made page is validated before any page is saved, so one invalid page leaves all
      // pages unsaved and keeps the dialog open. Pages that were never shown are neither checked
      // nor saved.
      foreach (LazyWrapper page in pages)
      {
        if (page.Lazy.IsValueCreated && !page.Lazy.Value.IsValid())
          return;
      }
      foreach (LazyWrapper page in pages)
      {
        if (page.Lazy.IsValueCreated)
          page.Lazy.Value.SaveSettings();
      }
      DialogResult = DialogResult.OK;
    }
  }

  /// <summary>The report-pane page: whether a single or a double click in the report pane opens an object.</summary>
  public sealed class ReportPaneControl : OnVisionSettingsControl
  {
    private readonly CheckBox singleClick = new CheckBox();

    public ReportPaneControl()
    {
      singleClick.Text = "Open objects with a single click";
      singleClick.AutoSize = true;
      Controls.Add(singleClick);
    }

    public bool OpenWithSingleClick
    {
      // The property reads and writes only the checkbox; Settings changes only when SaveSettings
      // runs.
      get { return singleClick.Checked; }
      set { singleClick.Checked = value; }
    }

    public override void LoadSettings()
    {
      // Any stored mode other than SingleClick leaves the box unchecked.
      singleClick.Checked = Settings.ReportPaneSelectionMode == Torvodex.Reporting.ObjectModel.onVision.ContentOpenMode.SingleClick;
    }

    public override void SaveSettings()
    {
      // An unchecked box stores DoubleClick, so any other mode read at load time is replaced by
      // DoubleClick on save.
      Settings.ReportPaneSelectionMode = singleClick.Checked ? Torvodex.Reporting.ObjectModel.onVision.ContentOpenMode.SingleClick : Torvodex.Reporting.ObjectModel.onVision.ContentOpenMode.DoubleClick;
    }
  }
}

namespace Torvodex.onVision.Forms.ReportWizard
{
  using System;
  using System.Windows.Forms;
  using Torvodex.onVision.Application;
  using Torvodex.Reporting.Base;
  using Torvodex.Reporting.ObjectModel;
  using Torvodex.Reporting.ObjectModel.onVision;

  /// <summary>What the report wizard starts from: the folder and template preselected, or the report it edits.</summary>
  public sealed class ReportWizardInfo
  {
    public ReportWizardInfo(OVSession session, EngineContextID context, bool reportView)
    {
      Session = session;
      Context = context;
      ReportView = reportView;
    }

    public OVSession Session { get; private set; }
    public EngineContextID Context { get; private set; }
    public bool ReportView { get; private set; }
    public IFolder Folder { get; set; }
    public IReportTemplate Template { get; set; }
    public IReport Report { get; set; }
    /// <summary>Whether the preselected folder and template only preset the first page.</summary>
    public bool PreselectionPurpose { get; set; }
  }

  /// <summary>
  /// The new-report wizard: its first page chooses the template the report is made from (or,
  /// for an open report, shows it). Finish keeps the chosen template in Info.Template and makes a
  /// report from it in the chosen folder (else the template's); Tag holds that report.
  /// </summary>
  public sealed class ReportWizard : Form
  {
    private readonly ReportWizardInfo info;
    private readonly bool reportMode;
    private WizardPagesData pageData = new WizardPagesData();
    private SelectReportTemplatePage templatePage;

    public ReportWizard(ReportWizardInfo info, bool reportMode)
    {
      this.info = info;
      this.reportMode = reportMode;
      Text = "Report wizard";
      StartPosition = FormStartPosition.CenterParent;
      Button finish = new Button();
      finish.Text = "Finish";
      finish.Dock = DockStyle.Bottom;
      finish.Click += Finish_Click;
      Button cancel = new Button();
      cancel.Text = "Cancel";
      cancel.Dock = DockStyle.Bottom;
      cancel.DialogResult = DialogResult.Cancel;
      CancelButton = cancel;
      pageData.Folder = info.Folder;
      pageData.Template = info.Template;
      if (!reportMode)
      {
        templatePage = new SelectReportTemplatePage(ref pageData, info.Session.Connection.Connection);
        templatePage.Dock = DockStyle.Fill;
        Controls.Add(templatePage);
        templatePage.Activate(true, null);
      }
      else
      {
        Label report = new Label();
        report.Dock = DockStyle.Fill;
        report.Text = info.Report != null ? info.Report.LocalizedName : string.Empty;
        Controls.Add(report);
      }
      Controls.Add(finish);
      Controls.Add(cancel);
    }

    public ReportWizardInfo Info
    {
      get { return info; }
    }

    private void Finish_Click(object sender, EventArgs e)
    {
      if (templatePage != null)
      {
        object next;
        if (!templatePage.Deactivate(true, out next))
          return;
        info.Template = pageData.Template;
        if (info.Template != null)
          Tag = CreateReport(pageData.Folder ?? info.Template.Parent, info.Template);
      }
      DialogResult = Tag != null || reportMode ? DialogResult.OK : DialogResult.Cancel;
    }

    /// <summary>
    /// Makes a report of the template's kind and name in the folder and checks it in; the new
    /// report as the folder lists it, or null where the folder or template is not of the repository.
    /// </summary>
    private static IReportBase CreateReport(IFolder folder, IReportTemplate template)
    {
      AlnoLix.Tree.ReportingFolder target = folder as AlnoLix.Tree.ReportingFolder;
      AlnoLix.Tree.ReportingReport source = template as AlnoLix.Tree.ReportingReport;
      if (target == null || source == null)
        return null;
      AlnoLix.Tree.ReportingReport report = target.ReportingReports.Add(source.ReportingReportTypeID);
      report.Name = source.Name;
      report.Checkin(true);
      foreach (IReportBase listed in folder.Reports)
        if (listed.ID == report.ID)
          return listed;
      return null;
    }
  }
}

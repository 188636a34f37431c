namespace Torvodex.onVision.Forms.ReportWizard
{
  using Torvodex.Reporting.ObjectModel;
  using Torvodex.Reporting.ObjectModel.onVision;

  /// <summary>
  /// What the pages of the new-report wizard collect: the folder the report goes into and the
  /// template it is made from.
  /// </summary>
  internal class WizardPagesData
  {
    public IFolder Folder { get; set; }

    public IReportTemplate Template { get; set; }
  }
}

/*
 * Wizard page that lets the user pick one report template from a report browser, which lists
 * report templates together with the personal and project folders. It also shows the chosen
 * template's localized user description in a read-only text box. The shared WizardPagesData object
 * carries the choice: the constructor and Activate preselect its Template or Folder, and
 * Deactivate writes the single selected item back into Template and passes the same object on as
 * the next page's data. The browser's ActiveItemChanged event keeps the description box in step
 * with the highlighted item.
 */
namespace Torvodex.onVision.Forms.ReportWizard
{
  using System.ComponentModel;
  using System.Windows.Forms;

  using Torvodex.Reporting.Common;
  using Torvodex.Reporting.Controls;
  using Resources;
  using Torvodex.Reporting.Forms;
  using Torvodex.Reporting.ObjectModel.onVision;
  using Torvodex.Reporting.OlapObjectModel;
  using Torvodex.Common.ObjectModel;

  /// <summary>
  /// Summary description for SelectReportTemplatePage.
  /// </summary>
  internal class SelectReportTemplatePage : UserControl, IWizardPage
  {
    /// <summary> 
    /// Required designer variable.
    /// </summary>
    private IContainer components;

    private ReportBrowser reportBrowser;
    private Label labelReportTemplates;
    private Label lbLngDescription;
    private TextBox tbLngDescription;

    /// <summary>
    /// InitializeComponent must run first because the browser and text box it creates are
    /// configured here. The handler is attached before Reload and the selection calls, so any
    /// ActiveItemChanged raised by the initial selection is already handled.
    /// </summary>
    protected internal SelectReportTemplatePage(ref WizardPagesData pageData, IApplicationConnection connection)
    {
      // Required for Windows.Forms Class Composition Designer support
      InitializeComponent();

      this.pageData = pageData;
      this.connection = connection;
      this.reportBrowser.BorderStyle = BorderStyle.Fixed3D;
      this.reportBrowser.ApplicationConnection = this.connection;
      // The flags are combined with bitwise OR, so the browser lists templates and both folder
      // kinds at once.
      this.reportBrowser.Document.StructureMode = ReportingStructureMode.ReportTemplates |
        ReportingStructureMode.PersonalFolder | ReportingStructureMode.ProjectFolder;
      this.reportBrowser.ActiveItemChanged += new System.EventHandler(this.reportBrowser_ActiveItemChanged);
      this.reportBrowser.Reload(false);
      this.tbLngDescription.Text = string.Empty;
      // A Template already stored in the page data is reselected. Otherwise the first item under
      // ReportTemplates is chosen, so the page opens with a selection even when the data carries
      // none.
      if (pageData.Template != null)
        this.reportBrowser.SelectItem(pageData.Template);
      else
        this.reportBrowser.SelectFirstItem(ReportingStructureMode.ReportTemplates);
    }

    /// <summary> 
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
      if( disposing )
      {
        if (components != null) 
        {
          components.Dispose();
        }
      }
      base.Dispose( disposing );
    }

    /// <summary>
    /// Runs each time the page is shown. When no template has been chosen yet but a folder has, the
    /// browser moves to that folder. A stored template leaves the current selection as it is.
    /// </summary>
    public void Activate(bool firstTime, object previousPageData)
    {
      this.currTemplate = this.pageData.Template;
      if (this.currTemplate == null && this.pageData.Folder != null)
      {
        this.reportBrowser.SelectItem(this.pageData.Folder);
      }
    }

    public string Caption
    {
      get { return Strings.ReportWizard_Caption; }
    }

    /// <summary>
    /// Moving on is allowed only with exactly one selected report. Zero or several selected items
    /// return false, with nextPageData set to null. The item goes through an 'as' cast, so an item
    /// that is not an IReportTemplate is stored as null.
    /// </summary>
    public bool Deactivate(bool advancing, out object nextPageData)
    {
      if (this.reportBrowser.SelectedReports.Count == 1)
      {
        this.pageData.Template = this.reportBrowser.SelectedReports[0] as IReportTemplate;
        nextPageData = this.pageData;
      }
      else
      {
        nextPageData = null;
        return false;
      }
      return true;
    }

    public string Description
    {
      get { return Strings.ReportWizard_SelectReportTemplate_Description; }
    }

    public bool ErrorInBox
    {
      get { return false; }
    }

    public string ErrorText
    {
      get { return Strings.ReportWizard_NoTemplateSelected; }
    }

    public void ForEachAction(object parameter, bool isActive)
    {
    }

    public int NextPage
    {
      get { return -1; }
    }

    public void OnHelp()
    {
      this.connection.Parent.ApplicationHelp.Open(HelpIDs.ReportWizardSelectTemplate);
    }

    public int PreviousPage
    {
      get { return -1; }
    }

    public bool ShowFinishButton
    {
      get { return false; }
    }

    public bool ShowHelpButton
    {
      get { return true; }
    }

    /// <summary>
    /// Shows the localized user description of the active item when that item is a template. A
    /// template without a description clears the box, and so does any item that is not an
    /// IReportTemplate.
    /// </summary>
    private void reportBrowser_ActiveItemChanged(object s, System.EventArgs e)
    {
      IReportTemplate activeTemplate = this.reportBrowser.ActiveReport as IReportTemplate;
      if (activeTemplate != null)
      {
        IString userDescription = activeTemplate.ReportParameters.UserDescription;
        this.tbLngDescription.Text = userDescription != null ? userDescription.LocalizedText : "";
      }
      else
        this.tbLngDescription.Text = string.Empty;
    }

    #region Component Designer generated code

    /// <summary> 
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SelectReportTemplatePage));
      this.reportBrowser = new Torvodex.Reporting.Controls.ReportBrowser();
      this.labelReportTemplates = new System.Windows.Forms.Label();
      this.lbLngDescription = new System.Windows.Forms.Label();
      this.tbLngDescription = new System.Windows.Forms.TextBox();
      this.SuspendLayout();
      // 
      // reportBrowser
      // 
      resources.ApplyResources(this.reportBrowser, "reportBrowser");
      this.reportBrowser.Name = "reportBrowser";
      // 
      // labelReportTemplates
      // 
      resources.ApplyResources(this.labelReportTemplates, "labelReportTemplates");
      this.labelReportTemplates.Name = "labelReportTemplates";
      // 
      // lbLngDescription
      // 
      resources.ApplyResources(this.lbLngDescription, "lbLngDescription");
      this.lbLngDescription.Name = "lbLngDescription";
      // 
      // tbLngDescription
      // 
      resources.ApplyResources(this.tbLngDescription, "tbLngDescription");
      this.tbLngDescription.Name = "tbLngDescription";
      this.tbLngDescription.ReadOnly = true;
      // 
      // SelectReportTemplatePage
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.tbLngDescription);
      this.Controls.Add(this.lbLngDescription);
      this.Controls.Add(this.labelReportTemplates);
      this.Controls.Add(this.reportBrowser);
      this.Name = "SelectReportTemplatePage";
      this.ResumeLayout(false);
      this.PerformLayout();

    }

    #endregion

    private WizardPagesData pageData;
    private IApplicationConnection connection;
    private IReportTemplate currTemplate;
  }
}

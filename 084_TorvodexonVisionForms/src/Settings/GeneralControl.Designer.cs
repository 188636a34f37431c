// ReSharper disable once CheckNamespace
namespace Torvodex.onVision.Forms.Settings
{
  partial class GeneralControl
  {
    /// <summary>
    /// Erforderliche Designervariable.
    /// </summary>
    private System.ComponentModel.IContainer components;

    /// <summary>
    /// Verwendete Ressourcen bereinigen.
    /// </summary>
    /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen.</param>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Vom Komponenten-Designer generierter Code

    /// <summary>
    /// Erforderliche Methode für die Designerunterstützung.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GeneralControl));
      this.groupBox1 = new System.Windows.Forms.GroupBox();
      this.rbR1C1 = new System.Windows.Forms.RadioButton();
      this.rbA1 = new System.Windows.Forms.RadioButton();
      this.cbAutoSaveLists = new System.Windows.Forms.CheckBox();
      this.cbAutoSaveReports = new System.Windows.Forms.CheckBox();
      this.groupBox3 = new System.Windows.Forms.GroupBox();
      this.reportBrowserStartReport = new Torvodex.Reporting.Controls.ReportBrowserComboBox();
      this.rbStartReportSelected = new System.Windows.Forms.RadioButton();
      this.rbStartReportLastOpened = new System.Windows.Forms.RadioButton();
      this.rbStartReportNone = new System.Windows.Forms.RadioButton();
      this.cbEnableReportsHistory = new System.Windows.Forms.CheckBox();
      this.errNoStartReport = new System.Windows.Forms.ErrorProvider(this.components);
      this.groupBox1.SuspendLayout();
      this.groupBox3.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.errNoStartReport)).BeginInit();
      this.SuspendLayout();
      // 
      // groupBox1
      // 
      resources.ApplyResources(this.groupBox1, "groupBox1");
      this.groupBox1.Controls.Add(this.rbR1C1);
      this.groupBox1.Controls.Add(this.rbA1);
      this.groupBox1.Name = "groupBox1";
      this.groupBox1.TabStop = false;
      // 
      // rbR1C1
      // 
      resources.ApplyResources(this.rbR1C1, "rbR1C1");
      this.rbR1C1.Name = "rbR1C1";
      this.rbR1C1.TabStop = true;
      this.rbR1C1.UseVisualStyleBackColor = true;
      // 
      // rbA1
      // 
      resources.ApplyResources(this.rbA1, "rbA1");
      this.rbA1.Name = "rbA1";
      this.rbA1.TabStop = true;
      this.rbA1.UseVisualStyleBackColor = true;
      // 
      // cbAutoSaveLists
      // 
      resources.ApplyResources(this.cbAutoSaveLists, "cbAutoSaveLists");
      this.cbAutoSaveLists.Name = "cbAutoSaveLists";
      this.cbAutoSaveLists.UseVisualStyleBackColor = true;
      // 
      // cbAutoSaveReports
      // 
      resources.ApplyResources(this.cbAutoSaveReports, "cbAutoSaveReports");
      this.cbAutoSaveReports.Name = "cbAutoSaveReports";
      this.cbAutoSaveReports.UseVisualStyleBackColor = true;
      // 
      // groupBox3
      // 
      resources.ApplyResources(this.groupBox3, "groupBox3");
      this.groupBox3.Controls.Add(this.reportBrowserStartReport);
      this.groupBox3.Controls.Add(this.rbStartReportSelected);
      this.groupBox3.Controls.Add(this.rbStartReportLastOpened);
      this.groupBox3.Controls.Add(this.rbStartReportNone);
      this.groupBox3.Name = "groupBox3";
      this.groupBox3.TabStop = false;
      // 
      // reportBrowserStartReport
      // 
      this.reportBrowserStartReport.CheckboxSelectionMode = false;
      this.reportBrowserStartReport.CheckSpecialPermission = false;
      resources.ApplyResources(this.reportBrowserStartReport, "reportBrowserStartReport");
      this.reportBrowserStartReport.Name = "reportBrowserStartReport";
      // 
      // rbStartReportSelected
      // 
      resources.ApplyResources(this.rbStartReportSelected, "rbStartReportSelected");
      this.rbStartReportSelected.Name = "rbStartReportSelected";
      this.rbStartReportSelected.TabStop = true;
      this.rbStartReportSelected.UseVisualStyleBackColor = true;
      this.rbStartReportSelected.Click += new System.EventHandler(this.OnStartReportModeChanged);
      // 
      // rbStartReportLastOpened
      // 
      resources.ApplyResources(this.rbStartReportLastOpened, "rbStartReportLastOpened");
      this.rbStartReportLastOpened.Name = "rbStartReportLastOpened";
      this.rbStartReportLastOpened.TabStop = true;
      this.rbStartReportLastOpened.UseVisualStyleBackColor = true;
      this.rbStartReportLastOpened.Click += new System.EventHandler(this.OnStartReportModeChanged);
      // 
      // rbStartReportNone
      // 
      resources.ApplyResources(this.rbStartReportNone, "rbStartReportNone");
      this.rbStartReportNone.Name = "rbStartReportNone";
      this.rbStartReportNone.TabStop = true;
      this.rbStartReportNone.UseVisualStyleBackColor = true;
      this.rbStartReportNone.Click += new System.EventHandler(this.OnStartReportModeChanged);
      // 
      // cbEnableReportsHistory
      // 
      resources.ApplyResources(this.cbEnableReportsHistory, "cbEnableReportsHistory");
      this.cbEnableReportsHistory.Name = "cbEnableReportsHistory";
      this.cbEnableReportsHistory.UseVisualStyleBackColor = true;
      // 
      // errNoStartReport
      // 
      this.errNoStartReport.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
      this.errNoStartReport.ContainerControl = this;
      // 
      // GeneralControl
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.cbEnableReportsHistory);
      this.Controls.Add(this.groupBox3);
      this.Controls.Add(this.cbAutoSaveLists);
      this.Controls.Add(this.cbAutoSaveReports);
      this.Controls.Add(this.groupBox1);
      this.Name = "GeneralControl";
      this.groupBox1.ResumeLayout(false);
      this.groupBox1.PerformLayout();
      this.groupBox3.ResumeLayout(false);
      this.groupBox3.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.errNoStartReport)).EndInit();
      this.ResumeLayout(false);
      this.PerformLayout();
    }

    #endregion

    private System.Windows.Forms.GroupBox groupBox1;
    private System.Windows.Forms.GroupBox groupBox3;
    private System.Windows.Forms.RadioButton rbR1C1;
    private System.Windows.Forms.RadioButton rbA1;
    private System.Windows.Forms.CheckBox cbAutoSaveLists;
    private System.Windows.Forms.CheckBox cbAutoSaveReports;
    private System.Windows.Forms.RadioButton rbStartReportSelected;
    private System.Windows.Forms.RadioButton rbStartReportLastOpened;
    private System.Windows.Forms.RadioButton rbStartReportNone;
    private Torvodex.Reporting.Controls.ReportBrowserComboBox reportBrowserStartReport;
    private System.Windows.Forms.CheckBox cbEnableReportsHistory;
    private System.Windows.Forms.ErrorProvider errNoStartReport;
  }
}

/*
 * Wizard page for Oracle connection options, such as lifetime, connect timeout and pooling sizes,
 * which are taken from the embedded options control. Validation copies these options into a
 * separate connection-string builder, opens a test connection and, on success, writes the options
 * into the shared result's connection string. The Test button runs the same check but only reports
 * it. Initialize must run before IsValid, because the check reads m_Result.
 */
using System;

using System.Text;
using System.Windows.Forms;

using Torvodex.Common.Controls;
using Torvodex.Common.Tools;
using AlnoLix.ProviderODP;
using AlnoLix.Resource;
using AlnoLix.Tools;
using AlnoLix.Tools.Configuration;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Administration;
using AlnoLix.ServerLibrary;

using AlnoLix.Admin.Snapin.Shared;


namespace AlnoLix.Admin.SnapIn.CosRegistrationWizard
{
  public partial class OracleConnectionOptionsPage : UserControl, IWizardPage
  {


    /// <summary>
    /// Set by Initialize; IsValid and the Test button both read it.
    /// </summary>
    private WizardResult m_Result;

    public OracleConnectionOptionsPage()
    {
      InitializeComponent();
    }


    #region IWizardPage Members

    bool IWizardPage.IsValid
    {
      get
      {
        // Each read of IsValid opens a real connection. On failure the user has already seen an
        // error box and the value is false.
        if (IsValidOracleConnect())
        {
          // Writes the options into the shared builder only after a successful test, so a failed
          // attempt leaves it unchanged.
          FillConnectionString(m_Result.ConnectionString);
          return true;
        }
        return false;
      }
    }


    WizardPage IWizardPage.PreviousPage
    {
      get
      {
        return WizardPage.OracleConnection;
      }
    }

    WizardPage IWizardPage.NextPage
    {
      get { return WizardPage.COSLogonInformation; }
    }

    bool IWizardPage.IsLastPage
    {
      get { return false; }
    }


    void IWizardPage.Initialize(WizardResult wizardResult)
    {
      this.m_Result = wizardResult;
    }

    WizardResult IWizardPage.Result
    {
      get
      {
        return m_Result;
      }
    }

    #endregion

    #region Private functions

    /// <summary>
    /// Numeric options are stored as strings through ToString; the boolean options are copied as
    /// they are.
    /// </summary>
    private void FillConnectionString(DWCoreConnectionStringBuilderBase connStringBuilder)
    {
      connStringBuilder.ConnectionLifetime = this.uscOracleOptionsPage.LifeTime.ToString();
      connStringBuilder.ConnectTimeout = this.uscOracleOptionsPage.ConnTimeout.ToString();
      connStringBuilder.PersistSecurityInfo = this.uscOracleOptionsPage.PersistSecInfo;
      connStringBuilder.Enlist = this.uscOracleOptionsPage.Enlist;
      connStringBuilder.Pooling = this.uscOracleOptionsPage.Pooling;
      connStringBuilder.IncrPoolSize = this.uscOracleOptionsPage.IncPoolSize.ToString();
      connStringBuilder.DecrPoolSize = this.uscOracleOptionsPage.DecPoolSize.ToString();
      connStringBuilder.MinPoolSize = this.uscOracleOptionsPage.MinPoolSize.ToString();
      connStringBuilder.MaxPoolSize = this.uscOracleOptionsPage.MaxPoolSize.ToString();
    }

    private bool IsValidOracleConnect()
    {
      // Builds a separate builder from the current connection string so the test can use the new
      // options without changing m_Result's builder.
      DWCoreConnectionStringBuilderBase connStringBuilder =
        DatabaseConnectionStringBuilder.GetDataBaseConnectionStringBuilder(m_Result.ConnectionString.ToString(true), DatabaseProviderType.Odp);
      FillConnectionString(connStringBuilder);

      try
      {
        // The outer finally calls SetClientReady on both the success return and the failure
        // return.
        DWFormsUtilities.SetClientBusy();
        try
        {
          IOracleServerAdministration oracleAdmin = (IOracleServerAdministration)AlnoLix.ServerLibrary.Administration.DatabaseAdministration(connStringBuilder,
            DatabaseProviderType.Odp, String.Empty);
          oracleAdmin.IsValidConnection(true);
          oracleAdmin.Close();
          // Keeps the closed admin object in the shared result for later use.
          m_Result.IOracleAdmin = oracleAdmin;
          return true;
        }
        catch (Exception ex)
        {
          // Only exceptions that are not DWCoreException are logged, but every failure is shown to
          // the user.
          if (!(ex is DWCoreException))
          {
            LOG.WriteError(ex);
          }
          CommonBox.ShowCritical(SnapinEnvironment.Singleton.ProductName,
            String.Format(StringResource.Singleton.GetStringWithReplace("Msg_CreationWizard_BadConnectOracleServer"), connStringBuilder.DataSource), 
            ex,
            CommonBoxButtons.OK);
          return false;
        }
      }
      finally
      {
        DWFormsUtilities.SetClientReady();
      }
    }


    private void btnTest_Click(object sender, EventArgs e)
    {

      // A failure message is already shown inside IsValidOracleConnect, so this only reports
      // success. The shared connection string is left unchanged here.
      if (IsValidOracleConnect())
      {
        CommonBox.ShowInfo(StringResource.Singleton.GetString("Msg_DatabaseConnectionString_ConnectionSuccessful"));
      }
 
    }

    #endregion

  }
}

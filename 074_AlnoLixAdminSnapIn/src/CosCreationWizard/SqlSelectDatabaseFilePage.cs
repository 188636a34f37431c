/*
 * Wizard page where the user picks the file the Repository database is built from: a script file
 * for an empty database or an .mdf data file for a database with data. Initialize must run first,
 * because it stores the shared WizardResult that every other member reads. Initialize enables the
 * data-file option only when the SQL server's host name matches the local machine and the database
 * is new, then restores earlier choices or default paths. NextPage checks that the chosen file
 * exists and, if it does not, keeps the wizard on this page with an error icon. Result writes the
 * chosen path and type back into the shared result.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using System.Net;

using Torvodex.Common.Controls;
using Torvodex.Common.Resources;
using Torvodex.Common.Tools;

using AlnoLix.ServerAPI.Administration;
using AlnoLix.Resource;
using System.Data.SqlClient;
using AlnoLix.ServerLibrary;

namespace AlnoLix.Admin.SnapIn.CosCreationWizard
{
  public partial class SqlSelectDatabaseFilePage : UserControl, IWizardPage
  {
    /// <summary>
    /// One dialog serves both browse buttons, so each click sets Title and Filter again; otherwise
    /// the last filter used would carry over.
    /// </summary>
    OpenFileDialog openFileDialog = new OpenFileDialog();
    /// <summary>
    /// Null until Initialize runs; PreviousPage, NextPage and Result all read it.
    /// </summary>
    private WizardResult m_Result;

    #region Consturctors

    public SqlSelectDatabaseFilePage()
    {
      InitializeComponent();
    }

    #endregion

    #region IWizardPage Members

    bool IWizardPage.IsValid
    {
      // Always true; the file check is done in NextPage instead.
      get { return true; }
    }

    WizardPage IWizardPage.PreviousPage
    {
      get
      {
        // Clears any error icon so it is not still showing if the user comes back to this page.
        ClearErrorProvider();
        m_Result.BeforeSqlFilePage = true;
        return WizardPage.SqlDatabaseName;
      }
    }

    WizardPage IWizardPage.NextPage
    {
      get 
      {
        // NextPage also validates. If IsValidFile fails, the page returns its own id and the
        // wizard stays here.
        if (IsValidFile())
        {
          m_Result.BeforeSqlFilePage = false;
          return WizardPage.COSAuthentication;
        }

        // Could NOT use the default
        // We have to re-enter the defaults
        if (m_Result.UseDefaultSqlFile)
        { m_Result.UseDefaultSqlFile = false; }

        return WizardPage.SqlSelectDatabaseFile; 
      }
    }

    bool IWizardPage.IsLastPage
    {
      get { return false; }
    }

    void IWizardPage.Initialize(WizardResult wizardResult)
    {
      this.btnBrowseForMDF.Image = ImageManager.Singleton.GetImage(Images.Browse);
      this.btnBrowseForScript.Image = ImageManager.Singleton.GetImage(Images.Browse);

      m_Result = wizardResult;
      // Initialize opens the admin object, reads only HostName from it and then closes it.
      ISqlServerAdministration sqlAdmin = m_Result.ISQLAdmin;

      sqlAdmin.Init(String.Empty);

      // Compares the names without regard to case, so "host1" and "HOST1" match. Only a local
      // server gets the data-file option enabled.
      if (sqlAdmin.HostName.ToUpper() == Dns.GetHostName().ToUpper())
      {
        rdoCreateEmptyDatabase.Enabled = true;
        rdoCreateFullDatabase.Enabled = true;
        rdoCreateFullDatabase.Checked = true;
      }
      else
      {
        rdoCreateEmptyDatabase.Enabled = true;
        rdoCreateFullDatabase.Enabled = false;
        rdoCreateEmptyDatabase.Checked = true;
      }

      sqlAdmin.Close();

      if (!m_Result.DatabaseNew) // Existing Repository... upgrade
      {
        rdoCreateEmptyDatabase.Enabled = true;
        // We can't create full database because
        // we have to attach database
        // This is not supported in light version
        rdoCreateFullDatabase.Enabled = false;
        rdoCreateEmptyDatabase.Checked = true;

        // Sets the stored type to match the only option that is enabled.
        m_Result.SQLFileType = SQLFileType.Script;
      }
      else
      {
        // Any stored type other than Script restores the full-database option when it is enabled.
        switch (m_Result.SQLFileType)
        {
          case SQLFileType.Script:
            rdoCreateEmptyDatabase.Checked = true;
            break;
          default:
            // When the server is remote the data-file option is disabled, so the empty-database
            // option checked earlier stays selected.
            if (rdoCreateFullDatabase.Enabled)
            {
              rdoCreateFullDatabase.Checked = true;
            }
            break;
        }
      }

      // A path saved from an earlier visit wins over the environment default. A null or empty path
      // falls back to the default.
      if (!String.IsNullOrEmpty(m_Result.SQLScriptFile))
      {
        txtBrowseForScript.Text = m_Result.SQLScriptFile;
      }
      else
      {
        txtBrowseForScript.Text = SnapinEnvironment.Singleton.SqlServerInitializeScriptFile;
      }
      if (!String.IsNullOrEmpty(m_Result.SQLMdfFile))
      {
        txtBrowseForMDF.Text = m_Result.SQLMdfFile;
      }
      else
      {
        txtBrowseForMDF.Text = SnapinEnvironment.Singleton.SqlServerBinaryFile;
      }
      // Setting Checked raises CheckedChanged only when the value actually changes, so this call
      // keeps the controls in step even when no radio changed.
      SetEnableState();
    }


    /// <summary>
    /// Stores only the path of the selected option. The other stored path keeps its earlier value
    /// for a later visit.
    /// </summary>
    WizardResult IWizardPage.Result
    {
      get
      {
        if (rdoCreateEmptyDatabase.Checked)
        {
          m_Result.SQLScriptFile = txtBrowseForScript.Text;
          m_Result.SQLFileType = SQLFileType.Script;
        }
        else
        {
          m_Result.SQLMdfFile = txtBrowseForMDF.Text;
          m_Result.SQLFileType = SQLFileType.MDF;
        }
        return m_Result;
      }
    }

    #endregion

    #region private methods

    /// <summary>
    /// Enables the text box and button of the selected option and disables the other pair. If the
    /// active text box is empty, it gets the focus.
    /// </summary>
    private void SetEnableState()
    {
      if (   rdoCreateEmptyDatabase.Checked)
      {

        txtBrowseForScript.Enabled = true;
        btnBrowseForScript.Enabled = true;
        if (String.IsNullOrEmpty(txtBrowseForScript.Text))
        {
          txtBrowseForScript.Focus();
        }

        txtBrowseForMDF.Enabled = false;
        btnBrowseForMDF.Enabled = false;

      }
      else
      {

        txtBrowseForMDF.Enabled = true;
        btnBrowseForMDF.Enabled = true;
        if (String.IsNullOrEmpty(txtBrowseForMDF.Text))
        {
          txtBrowseForMDF.Focus();
        }

        txtBrowseForScript.Enabled = false;
        btnBrowseForScript.Enabled = false;
      }
    }

    private void ClearErrorProvider()
    {
      // An empty string removes the icon. The icons are tied to the browse buttons, not to the
      // text boxes.
      errorProviderScriptFile.SetError(btnBrowseForScript, String.Empty);
      errorProviderMdfFile.SetError(btnBrowseForMDF, String.Empty);
    }



    private bool IsValidFile()
    {
      ClearErrorProvider();
      if (rdoCreateEmptyDatabase.Checked)
      {
        // script file
        txtBrowseForScript.Text = txtBrowseForScript.Text.Trim();
        // File.Exists returns false for an empty path, so an empty box fails here.
        if (!File.Exists(txtBrowseForScript.Text))
        {
          errorProviderScriptFile.SetError(btnBrowseForScript, StringResource.Singleton.GetString("Msg_FileDoesNotExist"));
          return false;
        }
      }
      else
      {
        // mdf file
        txtBrowseForMDF.Text = txtBrowseForMDF.Text.Trim();
        if (!File.Exists(txtBrowseForMDF.Text))
        {
          errorProviderMdfFile.SetError(btnBrowseForMDF, StringResource.Singleton.GetString("Msg_FileDoesNotExist"));
          return false;
        }
      }
      return true;
    }

    private void btnBrowseForMDF_Click(object sender, EventArgs e)
    {
      ClearErrorProvider();
      openFileDialog.Title = StringResource.Singleton.GetString("Cap_Selectfile");
      openFileDialog.Filter = "SQL Server data file (*.mdf)|*.mdf";
      // If the dialog is cancelled, the current text stays as it was.
      if (openFileDialog.ShowDialog() == DialogResult.OK)
      {
        txtBrowseForMDF.Text = openFileDialog.FileName;
      }
    }

    private void btnBrowseForScript_Click(object sender, EventArgs e)
    {
      ClearErrorProvider();
      openFileDialog.Title = StringResource.Singleton.GetString("Cap_Selectfile");
      openFileDialog.Filter = "SQL Server script (*.sql)|*.sql";
      if (openFileDialog.ShowDialog() == DialogResult.OK)
      {
        txtBrowseForScript.Text = openFileDialog.FileName;
      }
    }


    private void rdoCreateEmptyDatabase_CheckedChanged(object sender, EventArgs e)
    {
      // Switching options removes any error icon left over from the option just left.
      ClearErrorProvider();
      SetEnableState();
    }

    private void rdoCreateFullDatabase_CheckedChanged(object sender, EventArgs e)
    {
      ClearErrorProvider();
      SetEnableState();
    }

    #endregion


  }
}

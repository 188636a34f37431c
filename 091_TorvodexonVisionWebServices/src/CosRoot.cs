/*
 * Converts a logged-in tree root into a lightweight model holding the SSO settings, the ticket,
 * the password-change right and a list of projects. The constructor walks every project, copies
 * its languages, keeps only reportings of type ReportCatalog as CosReportCatalog entries, and then
 * sorts both the catalogs and the projects. Lookups by project GUID scan that list.
 */
using System;
using System.Collections.Generic;
using AlnoLix.Tree;

/// <summary>
/// Summary description for Root
/// </summary>
public class CosRoot
{
    #region private properties
    private CosSsoSettings m_refCosSsoSetting;
    private string m_strCosTicket = "";
    /// <summary>
    /// Starts true, but the constructor always overwrites it with the SSO edit-password right.
    /// </summary>
    private bool m_blnUserCanChangePassword = true;
    private List<CosProject> m_refCosProjects = new List<CosProject>();
    #endregion

    #region constructors
    public CosRoot(global::AlnoLix.Tree.Root root)
    {
        this.m_refCosSsoSetting = new CosSsoSettings(root.SsoManagement.SsoSetting);
        this.m_strCosTicket = root.Ticket;
        this.m_blnUserCanChangePassword = root.SsoManagement.HasEditPasswordRight();
        
        CosProject oCosProject;
        List<CosProjectLanguage> oCosProjectLanguages;
        foreach (global::AlnoLix.Tree.Project oDwCoreProject in root.Projects)
        {
            oCosProjectLanguages = GetProjectLanguages(oDwCoreProject.ProjectLanguages);
            oCosProject = new CosProject(oDwCoreProject.Name, oDwCoreProject.ID, oCosProjectLanguages);
            foreach (Reporting oReporting in oDwCoreProject.Reportings)
            {
                // Other reporting types are skipped, so a project without report catalogs ends up
                // with an empty catalog list.
                if (oReporting.TypeEnum == EReportingType.ReportCatalog)
                {
                    oCosProject.CosReportCatalogs.Add(new CosReportCatalog(oReporting));
                }
            }
            // Orders catalogs by name ignoring case, through CosReportCatalog.CompareTo.
            oCosProject.CosReportCatalogs.Sort();

            this.m_refCosProjects.Add(oCosProject);
        }
        this.m_refCosProjects.Sort();
    }

    /// <summary>
    /// Creates one CosProjectLanguage per language, copying its culture, description, ID and name.
    /// </summary>
    private List<CosProjectLanguage> GetProjectLanguages(ProjectLanguages projectLanguages)
    {
        List<CosProjectLanguage> oCosProjectLanguages = new List<CosProjectLanguage>();
        CosProjectLanguage oCosProjectLanguge;
        foreach (ProjectLanguage oProjectLanguage in projectLanguages)
        {
            oCosProjectLanguge = new CosProjectLanguage()
            {
                Culture = oProjectLanguage.Culture,
                Description = oProjectLanguage.Description,
                ID = oProjectLanguage.ID,
                Name = oProjectLanguage.Name
            };
            oCosProjectLanguages.Add(oCosProjectLanguge);
        }
        return oCosProjectLanguages;
    }
    #endregion

    public CosProject GetProjectByID(string guid)
    {
        foreach (CosProject oCosProject in this.m_refCosProjects)
        {
            // The GUID is formatted in its default hyphenated form and compared ignoring case, so
            // the uppercase form matches but a braced or hyphen-free string does not. When nothing
            // matches, the result is null.
            if (string.Compare(oCosProject.Guid.ToString(), guid, true) == 0) return oCosProject;
        }
        return null;
    }

    #region properties
    public List<CosProject> CosProjects
    {
        get { return this.m_refCosProjects; }
    }

    public List<CosReportCatalog> GetCosReportCatalogs(string projectID)
    {
        foreach (CosProject oCosProject in this.m_refCosProjects)
        {
            // Returns the project's own list rather than a copy, so changes made by a caller show
            // up here. Null means no project has that GUID.
            if (string.Compare(oCosProject.Guid.ToString(), projectID, true) == 0) return oCosProject.CosReportCatalogs;
        }
        return null;
    }

    public string CosTicket
    {
        get { return this.m_strCosTicket; }
    }

    public bool CosUserCanChangePasswordPermission
    {
        get { return this.m_blnUserCanChangePassword; }
    }

    public CosSsoSettings SsoSettings
    {
        get { return this.m_refCosSsoSetting; }
    }
    #endregion
}

/*
 * Captures one report catalog as a snapshot: its name, ID, type and two schedule permissions are
 * read once in the constructor. Instances sort by name ignoring case, which is how CosRoot orders
 * the catalogs of each project.
 */
using System;
using AlnoLix.Tree;

/// <summary>
/// Summary description for CosReportCatalog
/// </summary>
public class CosReportCatalog : IComparable<CosReportCatalog>
{
    #region private properties
    private string m_strName;
    private Guid m_guidID;
    private bool _canAdministerSchedules;
    private bool _canCreateSchedules;
    private EReportingType m_typeEnum;
    #endregion

    #region constructors
    public CosReportCatalog(Reporting reporting)
    {
        this.m_strName = reporting.Name;
        this.m_guidID = reporting.ID;
        this.m_typeEnum = reporting.TypeEnum;
        // A permission lookup that throws leaves the flag false, so a failing check reads as "not
        // allowed". The empty ThreadAbortException handler does not stop the abort, because the
        // runtime raises it again at the end of the catch block.
        try
        {
            _canAdministerSchedules = reporting.GetInheritedPermission(AlnoLix.Tree.PermissionID.ReportCatalogPermission.AdministerSchedules);
        }
        catch (System.Threading.ThreadAbortException)
        {
        }
        catch (Exception)
        {
            _canAdministerSchedules = false;
        }
        try
        {
            _canCreateSchedules = reporting.GetInheritedPermission(AlnoLix.Tree.PermissionID.ReportCatalogPermission.CreateSchedule);
        }
        catch (System.Threading.ThreadAbortException)
        {
        }
        catch (Exception)
        {
            _canCreateSchedules = false;
        }
    }
    #endregion

    #region properties
    public string Name
    {
        get { return this.m_strName; }
    }

    public Guid ID
    {
        get { return this.m_guidID; }
    }

	/// <summary>
	/// Gets this reporting's type.
	/// </summary>
	public EReportingType TypeEnum
	{
		get { return this.m_typeEnum; }		
	}
	#endregion

    /// <summary>
    /// Compares names ignoring case, so "sales" and "Sales" sort as equal.
    /// </summary>
    public int CompareTo(CosReportCatalog other)
    {
        return string.Compare(this.m_strName, other.Name, true);
    }

    /// <summary>
    /// Gets CanAdministerSchedules.
    /// </summary>
    /// <value>The value of the CanAdministerSchedules ReportCatalogPermission.</value>
    public bool CanAdministerSchedules
    {
        get { return this._canAdministerSchedules; }
    }

    public bool CanCreateSchedule
    {
        get { return this._canCreateSchedules; }
    }
}

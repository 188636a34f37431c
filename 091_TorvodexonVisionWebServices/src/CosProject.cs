using System;
using System.Collections.Generic;

/// <summary>
/// A project of the repository as the web client lists it: name, id, languages and report catalogs.
/// </summary>
public class CosProject : IComparable<CosProject>
{
    private readonly List<CosReportCatalog> m_refCosReportCatalogs = new List<CosReportCatalog>();

    public CosProject(string name, Guid guid, List<CosProjectLanguage> languages)
    {
        this.Name = name;
        this.Guid = guid;
        this.CosProjectLanguages = languages ?? new List<CosProjectLanguage>();
    }

    public string Name { get; private set; }

    public Guid Guid { get; private set; }

    public List<CosProjectLanguage> CosProjectLanguages { get; private set; }

    public List<CosReportCatalog> CosReportCatalogs
    {
        get { return this.m_refCosReportCatalogs; }
    }

    public int CompareTo(CosProject other)
    {
        return other == null ? 1 : string.Compare(this.Name, other.Name, StringComparison.CurrentCultureIgnoreCase);
    }
}

/// <summary>
/// The repository's sign-on settings the web client shows.
/// </summary>
public class CosSsoSettings
{
    public CosSsoSettings(global::AlnoLix.Tree.SsoSetting setting)
    {
        this.Setting = setting;
    }

    public global::AlnoLix.Tree.SsoSetting Setting { get; private set; }
}

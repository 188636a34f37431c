namespace AlnoLix_ComTree60
{
    /// <summary>The database of a repository given by connection string (the "Direct" logins).</summary>
    public enum EDatabaseProviderType
    {
        SqlServer2000,
        Oracle9i,
        SqlServer,
        OracleThin
    }
}

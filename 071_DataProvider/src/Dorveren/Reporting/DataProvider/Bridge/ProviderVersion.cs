namespace Dorveren.Reporting.DataProvider.Bridge
{
    // Provider versions the bridge can load.
    public enum ProviderVersion
    {
        Unknown,
        V112,
        V120
    }
}

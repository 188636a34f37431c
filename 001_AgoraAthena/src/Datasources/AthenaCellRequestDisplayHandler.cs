namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Used by an <see cref="AthenaCell"/> to notify that it is requesting Display
    /// </summary>
    /// <param name="cell"></param>
    public delegate void AthenaCellRequestDisplayHandler(AthenaCell cell);
}

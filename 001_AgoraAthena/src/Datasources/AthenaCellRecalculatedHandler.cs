namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Used by an <see cref="AthenaCell"/> to notify that it has been recalculated
    /// </summary>
    /// <param name="cell"></param>
    public delegate void AthenaCellRecalculatedHandler(AthenaCell cell);
}

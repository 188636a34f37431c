namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Used by an <see cref="AthenaCell"/> to notify that it's Presedents have been recalculated.
    /// <seealso cref="AthenaCell"/>
    /// </summary>
    /// <param name="cell"></param>
    public delegate void AthenaCellPresedentChangedHandler(AthenaCell cell);
}

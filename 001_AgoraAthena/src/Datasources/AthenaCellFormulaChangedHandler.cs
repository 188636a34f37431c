namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Used by an <see cref="AthenaCell"/> to notify that it's formula has changed
    /// </summary>
    /// <param name="cell"></param>
    public delegate void AthenaCellFormulaChangedHanlder(AthenaCell cell);
}

namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Used by an <see cref="AthenaCell"/> to notify that it has been moved
    /// </summary>
    /// <param name="oldRow">Previous row of the updated <see cref="AthenaCell"/></param>
    /// <param name="oldColumn">Previous column of the updated <see cref="AthenaCell"/></param>
    /// <param name="cell">Updated <see cref="AthenaCell"/></param>
    public delegate void AthenaCellMovedHandler(int oldRow,int oldColumn,AthenaCell cell);
}

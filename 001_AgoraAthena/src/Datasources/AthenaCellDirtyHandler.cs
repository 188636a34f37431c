namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Used by an <see cref="AthenaCell"/> to notify that it is dirty
    /// </summary>
    /// <param name="sheetID">ID of the <see cref="AthenaWorksheet"/> that the dirty <see cref="AthenaCell"/> is in</param>
    /// <param name="row">row of the dirty <see cref="AthenaWorksheet"/></param>
    /// <param name="column">column of the dirty<see cref="AthenaWorksheet"/></param>
    public delegate void AthenaCellDirtyHandler(int sheetID,int row,int column);
}

namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Interface that provides access to an <see cref="AthenaWorkbook"/> <see cref="AthenaWorksheet">Sheets</see>
    /// </summary>
    public interface AthenaWorksheetProvider
    {
        /// <summary>
        /// Returns an <see cref="AthenaWorksheet">Worksheet</see> with the ID passed in
        /// </summary>
        /// <param name="ID">ID of the sheet in the <see cref="AthenaWorkbook"/></param>
        /// <returns>An <see cref="AthenaWorksheet">Worksheet</see> with the ID passed in</returns>
        AthenaWorksheet GetSheet(int ID);


        /// <summary>
        /// Returns an <see cref="AthenaWorksheet">Worksheet</see> with the name passed in
        /// </summary>
        /// <param name="name">name of the sheet in the <see cref="AthenaWorkbook"/></param>
        /// <returns>An <see cref="AthenaWorksheet">Worksheet</see> with the name passed in</returns>
        AthenaWorksheet GetSheet(string name);


        /// <summary>
        /// Fired when a <see cref="AthenaWorksheet"/> has been removed
        /// </summary>
        event AthenaWorksheetRemovedHandler AthenaWorksheetRemoved;

        /// <summary>
        /// Lets a cell ask the workbook to raise its display request on the cell's behalf.
        /// </summary>
        void FireAthenaCellRequestDisplay(AthenaCell cell);
    }
}

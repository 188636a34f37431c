using System;

namespace Agora.Athena.Datasources
{
    /// <summary>
    /// AthenaCellProvider gives access to <see cref="AthenaCell"/> objects
    /// </summary>
    public interface AthenaCellProvider
    {
        /// <summary>
        /// Returns <see cref="AthenaCell"/> at the passed in Row and Column
        /// </summary>
        /// <param name="row">Rows Zero based index</param>
        /// <param name="column">Columns Zero Based Index</param>
        /// <returns><see cref="AthenaCell"/> at the passed in Row and Column</returns>
        AthenaCell GetCellAt(int row, int column);
    }
}

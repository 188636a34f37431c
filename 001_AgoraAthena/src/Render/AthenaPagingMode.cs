using System;

namespace Agora.Athena.Render
{
    /// <summary>
    /// Single pages each sheet on its own, while Spreadsheet treats the whole workbook as one
    /// document.
    /// </summary>
    public enum AthenaPagingMode
    {
        /// <summary>
        /// Page by printing the each sheet seperately.
        /// </summary>
        Single,

        /// <summary>
        /// Page by printing the entire spreadsheet as one document.
        /// </summary>
        Spreadsheet
    }
}

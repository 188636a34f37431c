using System;
using System.IO;
using Agora.Athena.Datasources;

namespace Agora.Athena.References
{
    /// <summary>
    /// Interface that defines a Holder object for References
    /// </summary>
    public interface AthenaReferenceHolder
    {
        /// <summary>
        /// Gets the Reference's <see cref="AthenaReferenceTypes">Type</see>.
        /// </summary>
        AthenaReferenceTypes ReferenceType { get;}

        /// <summary>
        /// Writes a BinaryWriter Object to include the references details.
        /// </summary>
        /// <param name="bw"><see cref="BinaryWriter"/> to Write the references too</param>
        void ToBinaryWriter(BinaryWriter bw);

        /// <summary>
        /// Sets the index for a <see cref="AthenaRangeReference"/>
        /// </summary>
        /// <param name="index">index to set the <see cref="AthenaRangeReference"/> to</param>
        void SetIndexMode(int index);

        /// <summary>
        /// Returns a string representation of the Reference.
        /// </summary>
        /// <param name="ignoreReferenceError">Display Cell Reference Errors when encountered</param>
        /// <returns>A string representation of the Reference</returns>
        string Display(bool ignoreReferenceError);

        /// <summary>
        /// Returns a string representation of the Reference.
        /// </summary>
        /// <param name="sheet">will return sheet name for cell/range references from other sheets</param>
        /// <param name="ignoreReferenceError">Display Cell Reference Errors when encountered</param>
        /// <returns></returns>
        string Display(AthenaWorksheet sheet, bool ignoreReferenceError);

        /// <summary>
        /// Removes References from an <see cref="AthenaCell"/> using the <see cref="AthenaCell.RemovePresedent"/> method
        /// </summary>
        /// <param name="cell"><see cref="AthenaCell"/> to remove the references from</param>
        void RemoveReferences(AthenaCell cell);

        /// <summary>
        /// Adds References to an <see cref="AthenaCell"/> using the <see cref="AthenaCell.AddPresedent"/> method.
        /// </summary>
        /// <param name="cell"><see cref="AthenaCell"/> to add the references too</param>
        void AddReferences(AthenaCell cell);

        /// <summary>
        /// Sets the References into RelativeMode, this assumes that the References were AbsoluteMode.
        /// </summary>
        /// <param name="sourceRow">Row of the Reference owner</param>
        /// <param name="sourceColumn">Column of the Reference owner</param>
        /// <param name="row">Row of the reference</param>
        /// <param name="column">Column of the reference</param>
        void SetRelativeMode(int sourceRow, int sourceColumn, int row, int column);

        /// <summary>
        /// Clears the RelativeMode back to AbsoluteMode from the constant values that were worked out previously.
        /// </summary>
        void ClearRelativeMode();

    }
}

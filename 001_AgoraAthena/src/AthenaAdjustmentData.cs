namespace Agora.Athena
{
    /// <summary>
    /// Describes an insert or delete of rows or columns as a starting index and a count.
    /// </summary>
    public struct AthenaAdjustmentData
    {
        /// <summary>
        /// Row or Column that the Inserted or Deleted Cells or rows start from.
        /// </summary>
        public int Start;

        /// <summary>
        /// Number of Rows or Columns that was inserted
        /// </summary>
        public int Count;
    }
}

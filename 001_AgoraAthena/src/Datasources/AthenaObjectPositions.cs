namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Options for how a custom object can be adjusted in respect to rows and columns
    /// </summary>
    public enum AthenaObjectPositions
    {
        /// <summary>
        /// Moves and Sizes with Moving and sizing of Rows and Columns
        /// </summary>
        MoveAndSize,

        /// <summary>
        /// Moves but doesnt Size with Moving and sizing of Rows and Columns
        /// </summary>
        MoveButDontSize,

        /// <summary>
        /// Doesnt Move or Size with Moving and sizing of Rows and Columns
        /// </summary>
        DontMoveOrSize
    }
}

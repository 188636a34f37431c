namespace Agora.Athena.Options
{
    /// <summary>
    /// Options for Calculation Modes within Calculon.
    /// </summary>
    public enum AthenaCalculationModes
    {
        /// <summary>
        /// No recalculation will take place for <see cref="Live"/> or <see cref="Static"/> <see cref="AthenaObjectPositions">Athena Objects</see>
        /// </summary>
        Edit=1,

        /// <summary>
        /// All <see cref="Live"/> <see cref="AthenaObjectPositions">Athena Objects</see> will be recalculated when they are checked for recalculation
        /// </summary>
        Live = 0,

        /// <summary>
        /// All <see cref="Static"/> <see cref="AthenaObjectPositions">Athena Objects</see> will be recalculated when they are checked for recalculation
        /// </summary>
        Static = 2
       
    }
}

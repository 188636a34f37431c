namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Used to access and fire <see cref="AthenaPromptPresedentChanged"/> and <see cref="AthenaCellPresedentChanged"/> events
    /// </summary>
    public interface AthenaPresedentManagerProvider
    {

        /// <summary>
        /// Fired when a <see cref="AthenaPrompt"/>'s Presedents has been updated
        /// </summary>
        event AthenaPromptPresedentChangedHandler AthenaPromptPresedentChanged;

        /// <summary>
        /// Fired when a <see cref="AthenaCell"/>'s Presedents has been updated
        /// </summary>
        event AthenaCellPresedentChangedHandler AthenaCellPresedentChanged;

        /// <summary>
        /// Called by a <see cref="AthenaPrompt"/> to notify that its <see cref="AthenaPromptPresedentChanged"/> should be fired
        /// </summary>
        /// <param name="prompt"><see cref="AthenaPrompt"/> that the <see cref="AthenaPromptPresedentChanged"/> event is been invoked for</param>
        void FireAthenaPromptPresedentChanged(AthenaPrompt prompt);

        /// <summary>
        /// Called by a <see cref="AthenaCell"/> to notify that its <see cref="AthenaCellPresedentChanged"/> should be fired
        /// </summary>
        /// <param name="cell"><see cref="AthenaCell"/> that the <see cref="AthenaCellPresedentChanged"/> event is been invoked for</param>
        void FireAthenaCellPresedentChanged(AthenaCell cell);

    }

    /// <summary>
    /// Structure used to contain details about a Prompt
    /// </summary>
    public struct AthenaPromptPresDetails
    {
        /// <summary>
        /// Locates a prompt by sheet ID, row and column.
        /// </summary>
        public int Row, Column, SheetID;
    }

    /// <summary>
    /// Used by a <see cref="AthenaPrompt"/> to notify that it's Presedents have been recalculated.
    /// </summary>
    public delegate void AthenaPromptPresedentChangedHandler ( AthenaPrompt prompt);
}

namespace Agora.Athena.Datasources
{
    /// <summary>
    /// AthenaPromptProvider 
    /// </summary>
    public interface AthenaPromptProvider
    {
        /// <summary>
        /// Returns an <see cref="AthenaPrompt"/> with the specific code.
        /// </summary>
        /// <param name="code">Unique Code of an <see cref="AthenaPrompt"/></param>
        /// <returns><see cref="AthenaPrompt"/></returns>
        AthenaPrompt GetPrompt(string code);

        /// <summary>
        /// Fires when an <see cref="AthenaPrompt"/> has been removed
        /// </summary>
        event AthenaPromptRemovedHandler AthenaPromptRemoved;
    }

    /// <summary>
    /// Used to notify that an <see cref="AthenaPrompt"/> has been removed
    /// </summary>
    /// <param name="prompt">AthenaPrompt that has been removed</param>
    public delegate void AthenaPromptRemovedHandler(AthenaPrompt prompt);
}

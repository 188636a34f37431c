namespace Agora.Athena.Options
{
    /// <summary>
    /// Visibility modes for options
    /// </summary>
    public enum AthenaVisibiltyModes
    {
        /// <summary>
        /// Set's it's options visibility as visible
        /// </summary>
        Visible = 1,

        /// <summary>
        /// Set's it's options visibility to hidden
        /// </summary>
        Hidden = 2,

        /// <summary>
        /// Set's it's options visibility to Very Hidden.
        /// </summary>
        VeryHidden = 4

    }





}

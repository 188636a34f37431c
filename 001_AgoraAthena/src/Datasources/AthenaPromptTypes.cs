using System;

namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Different types of <see cref="AthenaPrompt"/>
    /// </summary>
    public enum AthenaPromptTypes
    {
        /// <summary>
        /// The kind of value a prompt accepts.
        /// </summary>
        Query,
        Period,
        Time,
        DateTime,
        Date,
        Number,
        Text
    }
}

using System;

namespace Agora.Athena.References
{
    /// <summary>
    /// Enumeration of References Types
    /// </summary>
    public enum AthenaReferenceTypes
    {
        /// <summary>
        /// Reference Type of <see cref="AthenaCellReference"/>
        /// </summary>
        Cell,

        /// <summary>
        /// Reference Type of <see cref="AthenaNamedRangeReference"/>
        /// </summary>
        NamedRange,

        /// <summary>
        /// Reference Type of <see cref="AthenaPromptReference"/>
        /// </summary>
        Prompt,

        /// <summary>
        /// Reference Type of <see cref="AthenaRangeReference"/>
        /// </summary>
        Range
    }
}

using System;
using System.Collections.Generic;

namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Interface that defines access to a <see cref="AthenaNamedRangeManager"/>
    /// </summary>
    /// <seealso cref="AthenaNamedRangeManager"/>
    public interface AthenaNamedRangeProvider
    {
        /// <summary>
        /// Returns an an array of <see cref="AthenaNamedRange"/>
        /// </summary>
        /// <param name="name">name of the Named Range</param>
        /// <returns>an an array of <see cref="AthenaNamedRange"/></returns>
        AthenaNamedRange[] GetNamedRange(string name);

        /// <summary>
        /// Tests to see if a <see cref="AthenaNamedRange">Named Range</see> exists for the name passed in
        /// </summary>
        /// <param name="name">Name of the <see cref="AthenaNamedRange">Named Range</see> to search for.</param>
        /// <returns>A Boolean indicating <see langword="true"/> or <see langword="false"/> </returns>
        bool ContainsNamedRange(string name);

        /// <summary>
        /// An Enumerator containing all the names of <see cref="AthenaNamedRange">Named Ranges</see> in this <see cref="AthenaWorksheet"/>
        /// </summary>
        /// <returns>An <see cref="System.Collections.Generic.Dictionary.Enumerator">Enumerator</see> containing all the names of <see cref="AthenaNamedRange">Named Ranges</see> in this <see cref="AthenaWorksheet"/></returns>
        Dictionary<string, AthenaNamedRange[]>.Enumerator GetNamedRanges();

        /// <summary>
        /// Removes a <see cref="AthenaNamedRange">Named Range</see> in this <see cref="AthenaWorksheet"/> with the specific name passed in, or does nothing if the <see cref="AthenaNamedRange">Named Range</see> doesnt exist.
        /// </summary>
        /// <param name="name">Name of the <see cref="AthenaNamedRange">Named Range</see> to remove</param>
        void RemoveNamedRange(string name);
        
        /// <summary>
        /// Event fired when a <see cref="AthenaNamedRange"/> has been removed
        /// </summary>
        event AthenaNamedRangeRemovedHandler AthenaNamedRangeRemoved;
    }

    /// <summary>
    /// Used to notify that a <see cref="AthenaNamedRange"/> has been removed
    /// </summary>
    /// <param name="name">Name of the <see cref="AthenaNamedRange"/> that has been removed</param>
    public delegate void AthenaNamedRangeRemovedHandler(string name);
}

/*
 * Bit flags for output content: WORKSHEET|CUBE gives 5, and NONE is zero.
 */
using System;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    [Flags]
    public enum OutputContent
    {
        WORKSHEET = 1,
        DOCUMENT = 2,
        CUBE = 4,
        GRAPH = 8,
        NONE = 0
    }
}

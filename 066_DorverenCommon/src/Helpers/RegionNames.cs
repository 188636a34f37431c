/*
 * Holds a shared region name as a const, so its value is compiled into each referencing assembly.
 */
using System;

namespace Dorveren.Common.Helpers
{
    public static class RegionNames
    {
        public const String MainRegion = "MainRegion";
    }
}

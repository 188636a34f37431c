/*
 * Line styles a border can take; None is the default zero value.
 */
using System;

namespace Agora.Athena.Formatting
{
    public enum AthenaBorderStyles
    {
        None,
        Solid,
        Dash,
        Dot,
        Double,
        DashDot,
        DashDotDot
    }
}

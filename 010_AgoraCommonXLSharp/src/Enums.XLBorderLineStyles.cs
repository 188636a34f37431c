/*
 * Border line styles numbered from 0 (None) to 13 with no gaps.
 */
using System;

namespace Agora.Common.XLSharp {
    public enum XLBorderLineStyles {
        None = 0,
        Thin = 1,
        Medium = 2,
        Dashed = 3,
        Dotted = 4,
        Thick = 5,
        Double = 6,
        Hair = 7,
        MediumDashed = 8,
        DashDot = 9,
        MediumDashDot = 10,
        DashDotDot = 11,
        MediumDashDotDot = 12,
        SlantedDashDot = 13,
    }
}

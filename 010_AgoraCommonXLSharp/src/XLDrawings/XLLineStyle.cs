/*
 * Five line styles from Simple 0 to Triple 4; ThickThin and ThinThick differ only in the order of
 * their parts.
 */
using System;

namespace Agora.Common.XLSharp.XLDrawings {
    public enum XLLineStyle {
        Simple = 0,
        Double = 1,
        ThickThin = 2,
        ThinThick = 3,
        Triple = 4
    }
}

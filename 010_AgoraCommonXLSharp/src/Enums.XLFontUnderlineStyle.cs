/*
 * Font underline styles; the accounting styles use 0x21 and 0x22.
 */
using System;

namespace Agora.Common.XLSharp {
    public enum XLFontUnderlineStyle {
        None = 0x00,
        Single = 0x01,
        Double = 0x02,
        SingleAccounting = 0x21,
        DoubleAccounting = 0x22,
    }
}

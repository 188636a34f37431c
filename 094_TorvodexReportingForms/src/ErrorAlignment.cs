/*
 * Alignment flags for error display; each value is a separate bit, so sides combine with bitwise
 * OR.
 */
using System;

namespace Torvodex.Reporting.Forms
{
  [Flags]
  internal enum ErrorAlignment
  {
    Left = 1,
    VCenter = 2,
    Right = 4,
    Bottom = 16,
    HCenter = 32,
    Top = 64,
    Inner = 256,
    Outer = 512
  }
}

// Stand-in for GemBox.ExcelLite's licence call. The stand-in verifies no key, so it accepts none.
using System;

namespace GemBox.ExcelLite
{
    public static class ExcelLite
    {
        public static void SetLicense(string key)
        {
            throw new InvalidOperationException("The GemBox.ExcelLite stand-in cannot verify licence keys.");
        }
    }
}

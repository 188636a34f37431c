/*
 * Holds one immutable RGB color as three bytes, each 0 to 255, set once in the constructor and
 * exposed read-only.
 */
using System;

namespace Dorveren.ElmeRio.Core.Impl.Common
{
    public class ColorInfo
    {
        private Byte r;
        private Byte g;
        private Byte b;
        public ColorInfo(Byte r, Byte g, Byte b)
        {
            this.r = r;
            this.g = g;
            this.b = b;
        }

        public Byte Red { get { return r; } }
        public Byte Green { get { return g; } }
        public Byte Blue { get { return b; } }
    }
}

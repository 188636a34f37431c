using System;
using System.Runtime;

namespace Dorveren.Reporting.DataProvider.Interop
{
    class Marshaller
    {
        protected long javaTimeShiftTicks;

        public Marshaller()
        {
            // Unix epoch, the zero point of Java millisecond timestamps. Ticks = ms * 10000 +
            // shift, so 1000 ms gives shift + 10,000,000.
            DateTime javaStart = new DateTime(1970, 1, 1, 0, 0, 0);
            javaTimeShiftTicks = javaStart.Ticks;  // used to convert java milliseconds to to c# ticks
        }
    }

    class MarshallerEx : Marshaller
    {
        public MarshallerEx() : base()
        {
        }
    }
}

/*
 * Parses the category axis options record from its raw data in the constructor. Seven two-byte
 * values at offsets 0 to 12 give the limits and units, and the two-byte value at offset 14 is
 * turned into a date by DateHelper.GetDate. The flag word at offset 16 gives eight booleans, one
 * for each bit from 0x1 to 0x80.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// Options of a category axis: limits, units and the crossing date, each possibly automatic.
    /// </summary>
    internal class ChartAXCEXTRecord : BiffBaseRecord
    {
        public ChartAXCEXTRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            CategoryMinimum = IntegerHelper.getInt2(d, 0);
            CategoryMaximum = IntegerHelper.getInt2(d, 2);
            MajorCategory = IntegerHelper.getInt2(d, 4);
            MajorUnits = IntegerHelper.getInt2(d, 6);
            MinorCategory = IntegerHelper.getInt2(d, 8);
            MinorUnits = IntegerHelper.getInt2(d, 10);
            BaseUnit = IntegerHelper.getInt2(d, 12);
            // The crossing date is stored as a two-byte number and converted with
            // DateHelper.GetDate.
            CrossDate = DateHelper.GetDate(IntegerHelper.getInt2(d, 14));
            // Each flag reads the word at offset 16 again and tests one bit. For example, a word
            // of 0x13 sets IsAutoMin, IsAutoMax and IsDateAxis, and leaves the other five false.
            IsAutoMin = (IntegerHelper.getInt2(d, 16) & 0x1) != 0;
            IsAutoMax = (IntegerHelper.getInt2(d, 16) & 0x2) != 0;
            IsAutoMajor = (IntegerHelper.getInt2(d, 16) & 0x4) != 0;
            IsAutoMinor = (IntegerHelper.getInt2(d, 16) & 0x8) != 0;
            IsDateAxis = (IntegerHelper.getInt2(d, 16) & 0x10) != 0;
            IsAutoBase = (IntegerHelper.getInt2(d, 16) & 0x20) != 0;
            IsAutoCross = (IntegerHelper.getInt2(d, 16) & 0x40) != 0;
            IsAutoDate = (IntegerHelper.getInt2(d, 16) & 0x80) != 0;
        }

        public int CategoryMinimum { get; private set; }
        public int CategoryMaximum { get; private set; }
        public int MajorCategory { get; private set; }
        public int MajorUnits { get; private set; }
        public int MinorCategory { get; private set; }
        public int MinorUnits { get; private set; }
        public int BaseUnit { get; private set; }
        public DateTime CrossDate { get; private set; }
        public bool IsAutoMin { get; private set; }
        public bool IsAutoMax { get; private set; }
        public bool IsAutoMajor { get; private set; }
        public bool IsAutoMinor { get; private set; }
        public bool IsDateAxis { get; private set; }
        public bool IsAutoBase { get; private set; }
        public bool IsAutoCross { get; private set; }
        public bool IsAutoDate { get; private set; }
    }
}

/*
 * Reads a callout rule record. The constructor reads two 4-byte integers, a rule ID and a shape
 * ID, from the record payload, and they are then exposed read-only. ToString gives a readable
 * dump.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
    internal class EscherCalloutRuleRecord : EscherBaseRecord
    {
        private int _ruleID = 0;
        private int _shapeID = 0;


        public EscherCalloutRuleRecord(int length, int version, int offset, BiffRecord record)
            : base(XLEscherRecordTypes.CalloutRule, length, version, offset, record, false)
        {
            // The rule ID takes the first 4 bytes at offset and the shape ID the next 4, so at
            // least 8 bytes must be present from offset.
            _ruleID = IntegerHelper.getInt4(Record.Data, offset);
            _shapeID = IntegerHelper.getInt4(Record.Data, offset + 4);
        }

        public int RuleID
        {
            get { return _ruleID; }
        }

        public int ShapeID
        {
            get { return _shapeID; }
        }

        public override string ToString()
        {
            string s = "Callout Rule Information\r\n";
            s += " Rule ID = " + _ruleID + "\r\n";
            s += " Shape ID = " + _shapeID + "\r\n";

            return s;
        }
    }
}

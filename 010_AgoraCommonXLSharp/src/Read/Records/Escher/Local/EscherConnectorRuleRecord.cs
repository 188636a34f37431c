/*
 * Decodes a connector rule record made of six 4-byte integers: a rule ID, shape A and shape B IDs,
 * a connector ID, and a connection index for each of shapes A and B. All six are read once in the
 * constructor and exposed through read-only properties. ToString prints them one per line.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
    internal class EscherConnectorRuleRecord : EscherBaseRecord
    {
        private int _ruleID = 0;
        private int _shapeAID = 0;
        private int _shapeBID = 0;
        private int _connectorID = 0;
        private int _shapeAConnectionIndex = 0;
        private int _shapeBConnectionIndex = 0;

        public EscherConnectorRuleRecord(int length, int version,
                                         int offset, BiffRecord record)
            : base(XLEscherRecordTypes.ConnectorRule, length, version,
                   offset, record, false)
        {
            // Fields are packed back to back in 4-byte steps. The rule ID is at offset, shape A at
            // +4, shape B at +8 and the connector at +12. The A and B connection indexes follow at
            // +16 and +20, so the record needs 24 bytes from offset.
            _ruleID = IntegerHelper.getInt4(Record.Data, offset);
            _shapeAID = IntegerHelper.getInt4(Record.Data, offset + 4);
            _shapeBID = IntegerHelper.getInt4(Record.Data, offset + 8);

            _connectorID = IntegerHelper.getInt4(Record.Data, offset + 12);
            _shapeAConnectionIndex = IntegerHelper.getInt4(Record.Data,
                                                             offset + 16);
            _shapeBConnectionIndex = IntegerHelper.getInt4(Record.Data,
                                                             offset + 20);
        }

        public int ShapeBConnectionIndex
        {
            get { return _shapeBConnectionIndex; }
        }

        public int ShapeAConnectionIndex
        {
            get { return _shapeAConnectionIndex; }
        }

        /// <summary>
        /// ConnectoryID returns the value read at offset+12, the same one ToString labels as the
        /// connectory shape ID.
        /// </summary>
        public int ConnectoryID
        {
            get { return _connectorID; }
        }

        public int RuleID
        {
            get { return _ruleID; }
        }

        public int ShapeAID
        {
            get { return _shapeAID; }
        }

        public int ShapeBID
        {
            get { return _shapeBID; }
        }

        public override string ToString()
        {
            string s = "Connector Rule Information\r\n";
            s += " Rule ID = " + _ruleID + "\r\n";
            s += " Shape A ID = " + _shapeAID + "\r\n";
            s += " Shape B ID = " + _shapeBID + "\r\n";
            s += " Connectory Shape ID = " + _connectorID + "\r\n";
            s += " Shape A Connection Index = "
                  + _shapeAConnectionIndex + "\r\n";
            s += " Shape B Connection Index = "
                  + _shapeBConnectionIndex + "\r\n";

            return s;
        }
    }
}

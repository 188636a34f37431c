using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    /// <summary>
    /// Beginning of a substream: the BIFF version and the kind of substream that follows.
    /// </summary>
    internal class BiffBOFRecord : BiffBaseRecord
    {
        /// <summary>Substream kinds of the dt field.</summary>
        public const int WorkbookGlobals = 0x0005, VisualBasicModule = 0x0006, Worksheet = 0x0010,
            Chart = 0x0020, MacroSheet = 0x0040, Workspace = 0x0100;

        private int _version;
        private int _substreamType;

        public BiffBOFRecord(BiffRecord record) : base(record)
        {
            _version = IntegerHelper.getInt2(Record.Data);
            _substreamType = IntegerHelper.getInt2(Record.Data, 2);
        }

        /// <summary>0x0600 for BIFF8, 0x0500 for BIFF5/7.</summary>
        public int Version { get { return _version; } }
        public bool IsBiff8 { get { return _version == 0x0600; } }
        public int SubstreamType { get { return _substreamType; } }

        public override string RecordInformation
        {
            get { return base.RecordInformation + ": Version = 0x" + _version.ToString("X4") + ", Type = 0x" + _substreamType.ToString("X4"); }
        }
    }
}

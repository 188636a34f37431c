/*
 * Turns the record payload into a list of two-byte integers, one per pair of bytes, exposed
 * through Count and the indexer.
 */
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    internal class BiffTabIDRecord : BiffBaseRecord
    {
        private List<int> _tabs = new List<int>();
        
        public BiffTabIDRecord(BiffRecord record) : base(record)
        {
            // Integer division drops a trailing odd byte, so a 6-byte payload and a 7-byte payload
            // both give 3 entries.
            for (int i = 0; i < Record.Data.Length / 2; i++)
            {
                _tabs.Add(IntegerHelper.getInt2(Record.Data, i * 2));
            }
        }

        public int Count
        {
            get
            {
                return _tabs.Count;
            }
        }

        public int this[int index]
        {
            get
            {
                return _tabs[index];
            }
        }
    }
}

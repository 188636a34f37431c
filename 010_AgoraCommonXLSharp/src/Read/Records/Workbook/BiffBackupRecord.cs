using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    /// <summary>
    /// Record for the BIFF Record BackupRecord.
    /// </summary>
    internal class BiffBackupRecord : BiffBaseRecord
    {
        private bool _backup;

        /// <summary>
        /// Initializes a new instance of the <see cref="BiffBackupRecord"/> class.
        /// </summary>
        /// <param name="record">The record.</param>
        public BiffBackupRecord(BiffRecord record)
            : base(record)
        {
            _backup = IntegerHelper.getInt2(Record.Data) == 1;
        }

        /// <summary>
        /// Gets a value indicating whether [back up].
        /// </summary>
        /// <value><c>true</c> if [back up]; otherwise, <c>false</c>.</value>
        public bool Backup
        {
            get { return _backup; }
        }

        /// <summary>
        /// Converts to string.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            return base.ToString() + ": Backup = " + _backup;
        }
    }
}

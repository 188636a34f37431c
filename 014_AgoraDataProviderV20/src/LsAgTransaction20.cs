/*
 * Transaction object that records its connection and isolation level; Commit and Rollback have
 * empty bodies and do nothing here.
 */
using System;
using System.Data;
using System.Data.Common;

namespace Agora.DataProvider.V20
{
    public class LsAgTransaction20:DbTransaction
    {
        private LsAgConnection20 _mCon;
        /// <summary>
        /// ReadCommitted unless the second constructor supplies another level.
        /// </summary>
        private IsolationLevel _iso = IsolationLevel.ReadCommitted;

        public LsAgTransaction20(LsAgConnection20 con)
        {
	        _mCon = con;
        }

        public LsAgTransaction20(LsAgConnection20 con,IsolationLevel iso)
        {
	        _mCon = con;
	        _iso = iso;
        }

        public override void Commit()
        {
        }

        protected override DbConnection DbConnection
        {
	        get { return _mCon; }
        }

        public override IsolationLevel IsolationLevel
        {
	        get { return _iso; }
        }

        public override void Rollback()
        {
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Calls Rollback when disposed with a connection still attached; with the empty
                // Rollback this has no effect.
                if (this.Connection != null)
                {                    
                    this.Rollback();                    
                }
            }
            GC.SuppressFinalize(this);
        }
    }
}

/*
 * Keeps a process-wide pool of InternalConnection objects behind a lock-guarded singleton.
 * GetInstance creates the pool on first use and counts each access as a user; Shutdown decrements
 * that count and, at zero, shuts every pooled connection down and drops the singleton.
 * get_Connection first removes Broken connections, then reuses an Available connection whose
 * connection string matches ignoring case, logging it back on if needed, or else builds and adds a
 * new one. All pool state is touched only while holding the shared locker.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Agora.Gateway;
using Agora.Engine;
using System.Data;
using LS_USER_VALIDATE = Agora.Engine.csDtoUser.LS_USER_VALIDATE;
using LS_USER_VALIDATE_MODE = Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE;

namespace Agora.DataProvider.V20
{
    public class LsAgConnectionPool20
    {
        private List<InternalConnection> mConnections = new List<InternalConnection>();
        /// <summary>
        /// Cap on pooled connections; reaching it makes get_Connection throw instead of adding
        /// another connection.
        /// </summary>
        private const int MAX_CONNECTIONS = 20000;
        private static LsAgConnectionPool20 _Instance = null;
        private int mId = 0;
        /// <summary>
        /// Incremented by every read of GetInstance and decremented by Shutdown; connections are
        /// torn down only when the count reaches zero or below.
        /// </summary>
        private int mUserCount = 0;
        public static System.Object locker = new System.Object();
        #region "Singleton Accessor and Deconstructor"

        /// <summary>
        /// Drops the singleton only if it still refers to this object, so a finalizer running on an
        /// old pool cannot discard a newer instance.
        /// </summary>
        private void Clear()
        {
            lock (locker)
            {
                if (ReferenceEquals(_Instance, this))
                {
                    _Instance = null;
                }
            }
        }

        ~LsAgConnectionPool20()
        {
            Shutdown();
        }

        /// <summary>
        /// Each read counts as a new user, so every reader needs a matching Shutdown call before
        /// the pool can be torn down.
        /// </summary>
        public static LsAgConnectionPool20 GetInstance
        {
            get
            {
                lock (locker)
                {
                    try
                    {
                        if (_Instance == null)
                        {
                            _Instance = new LsAgConnectionPool20();
                        }
                    }
                    catch (Exception)
                    {
                    }
                    finally
                    {
                        _Instance.mUserCount++;
                    }
                    return _Instance;
                }
            }
        }


        #endregion




        /// <summary>
        /// Example: two callers read GetInstance, giving a count of 2. The first Shutdown leaves 1
        /// and closes nothing. The second reaches 0, shuts down each connection's session and
        /// clears the singleton, so the next GetInstance builds a fresh pool.
        /// </summary>
        public void Shutdown()
        {
            lock(locker)
            { 
                try
                {
                    mUserCount--;
                    if (mUserCount <= 0)
                    {
                        foreach (InternalConnection conn in mConnections)
                        {
                            conn.Shutdown();
                        }
                        Clear();
                    }
                }
                catch (Exception)
                {
                }
            }
        }

      
        
        /******
         * CONNECTION FACTORY METHOD
         ********/
        public InternalConnection get_Connection(string ConnectionString)
        {
            // Returns a connection that is Open and marked unavailable to other callers. Errors
            // raised inside the lock are stored and rethrown after the lock is released, carrying
            // only the message.
            int i = 0;
            bool ok = false;
            InternalConnection NextAvailableConn = null;
            Exception caught = null;
            lock (locker)
            {
                try
                {
                    // FIRST CLEANUP POOL
                    try
                    {
                        // Broken connections are dropped before the search so they are not handed
                        // out; a failure here does not stop the lookup.
                        cleanupConnections();
                    }
                    catch (Exception)
                    {
                    }
                   
    
                    // THEN FIND AVAILABLE CONNECTION
                    foreach (InternalConnection conn in mConnections)
                    {
                        i++;
                        if (i > MAX_CONNECTIONS)
                        {
                            throw (new Exception(string.Format("Maximum number of connections ({0}) exceeded.", MAX_CONNECTIONS)));
                        }
                        // Matching ignores case over the whole string, so "URL=a;Password=x" and
                        // "url=a;password=x" share connections, while any difference in spacing or
                        // key order does not.
                        ok = conn.ConnectionString.ToLower() == ConnectionString.ToLower() && conn.Available;
    
                        if (ok)
                        {
                            NextAvailableConn = conn;
                            break;
                        }
                    }
                    
                    // THEN CREATE NEW CONNECTION IF NEEDED
                    if (!ok)
                    {
                        try
                        {
                            // With the maximum already pooled, no further connection is added.
                            if (i >= MAX_CONNECTIONS)
                            {
                                throw (new Exception(string.Format("Maximum number of connections ({0}) exceeded.", MAX_CONNECTIONS)));
                            }
                            mId++;
                            // The constructor starts the session and logs on. If it throws,
                            // nothing is added to the pool, though mId has already advanced.
                            NextAvailableConn = new InternalConnection(ConnectionString, mId);
                            mConnections.Add(NextAvailableConn);
                        }
                        catch (Exception err)
                        {
                            throw (new Exception(err.Message, err));
                        }
    
                    }
                    else // or LOGON if needed
                    {

                        // A reused connection was closed earlier and its user may already be
                        // logged off. In that case it logs on again with the stored credentials,
                        // which for token logons are datalink|token and an empty password.
                        if (NextAvailableConn.State != ConnectionState.Open)
                        {
                            if (!NextAvailableConn.AgoraGateway.Users.LogonDone)
                            { 
                                string logonError = "";
                                string exc = "";
                                try
                                {
                                    LS_USER_VALIDATE ReturnCode = NextAvailableConn.AgoraGateway.Users.Logon(NextAvailableConn.Username, NextAvailableConn.Password, LS_USER_VALIDATE_MODE.NORMAL, 0, ref logonError, ref exc);

                                    if (ReturnCode != LS_USER_VALIDATE.OK)
                                    {
                                        throw new Exception( logonError );
                                    }
                            
                                }
                                catch (Exception err)
                                {
                                    throw new Exception(err.Message + '\n' + logonError);
                                }
                            }
                            // Setting Open only records the state; Available is cleared here so
                            // the same connection is not handed to a second caller until it is
                            // closed again.
                            NextAvailableConn.State = ConnectionState.Open;
                            NextAvailableConn.Available = false;
                        }
                    }
                }
                catch (Exception err0)
                {
                    caught = err0;
                }
            }
            if (caught != null) throw (new Exception(caught.Message));
            return NextAvailableConn;
        }


        /// <summary>
        /// Indices are collected from the end backwards, so removing them in list order deletes
        /// higher positions first and the remaining indices stay valid; for example, Broken entries
        /// at 1 and 3 yield [3, 1]. Each entry is closed first, which runs the logoff, and is
        /// removed even if Close throws.
        /// </summary>
        private void cleanupConnections()
        {
            List<int> removeIndex = new List<int>();

            for (int i = mConnections.Count - 1; i >= 0; i--)
            {
                if (mConnections[i].State == ConnectionState.Broken)
                {
                    removeIndex.Add(i);
                }
            }

            for (int i = 0; i < removeIndex.Count; i++)
            {
                try
                {  
                    mConnections[removeIndex[i]].Close();
                }
                finally
                {
                    mConnections.RemoveAt(removeIndex[i]);
                }
            }
        }




    }
}

/*
 * Pools engine connections for the process through the single static Instance.
 * InitEngineConnections fills the pool with EngineConnectionPoolSize connections that share
 * EngineConnectionString. GetEngineConnection hands out an idle pooled connection, preferring one
 * already logged on as the requested user, then an unused one, then one held by another user,
 * which it logs off first. When no pooled connection is idle, it builds a dynamic connection
 * outside the pool. Each handed-out connection goes back through ReturnEngineConnection: pooled
 * ones are only marked free and keep their logon, while dynamic ones are disposed.
 */
using System;
using System.Collections.Generic;
using Agora.Athena.Perf;

namespace Agora.Athena.Connections {
    public class AthenaConnectionManager {
        private int _dynamicConnectionCount = 0;
        public static AthenaConnectionManager Instance = new AthenaConnectionManager();
        private List<AthenaAgoraCacheConnection> _cacheConnections = new List<AthenaAgoraCacheConnection>();
        private List<AthenaAgoraEngineConnection> _engineConnections = new List<AthenaAgoraEngineConnection>();

        /// <summary>
        /// Only InitEngineConnections reads the pool size, so changing it afterwards neither grows
        /// nor shrinks the pool.
        /// </summary>
        private int _engineConnectionPoolSize = 10;
        private int _cacheConnectionPoolSize = 5;

        /// <summary>
        /// This must be set before GetEngineConnection, which throws on an empty string, and before
        /// InitEngineConnections, which copies it into every pooled connection.
        /// </summary>
        private string _engineConnectionString = "";

        /// <summary>
        /// The constructor is private, so the static Instance is the only manager.
        /// </summary>
        private AthenaConnectionManager() {
        }

        public string EngineConnectionString {
            get {
                return _engineConnectionString;
            }

            set {
                _engineConnectionString = value;
            }
        }

        #region Pool Size Stuff

        public int EngineConnectionPoolSize {
            get {
                return _engineConnectionPoolSize;
            }

            set {
                _engineConnectionPoolSize = value;
            }
        }

        public int CacheConnectionPoolSize {
            get {
                return _cacheConnectionPoolSize;
            }

            set {
                _cacheConnectionPoolSize = value;
            }
        }
        #endregion

        /// <summary>
        /// This appends to the pool instead of replacing it, so a second call doubles the pool.
        /// With connect false, sessions open later, when Logon calls Connect on a connection that
        /// is not yet connected.
        /// </summary>
        public void InitEngineConnections(Boolean connect) {
            AthenaAgoraEngineConnection con = null;
            for (int i = 0; i < _engineConnectionPoolSize; i++) {
                con = new AthenaAgoraEngineConnection();
                con.ConnectionString = _engineConnectionString;
                _engineConnections.Add(con);
                if (connect) {
                    con.Connect();
                }
            }
        }

        public AthenaAgoraEngineConnection GetEngineConnection(string userName) {
            if (_engineConnectionString.Length == 0) {
                throw new Exception("Set Engine Connection String Before Getting An Engine Connection");
            }
            lock (_engineConnections) {
                // One pass over the idle connections records the first index of each kind: free
                // (no user), same user and other user. Example: slots [busy, 'bob', '', 'ann']
                // requested for 'ann' give diff=1, free=2 and same=3.
                int foundFreeCon = -1;
                int foundSameUser = -1;
                int foundDiffUser = -1;
                for (int i = 0; i < _engineConnections.Count; i++) {
                    if (_engineConnections[i].InUse) {
                        continue;
                    }

                    if ((_engineConnections[i].LoggedOnUser.Length == 0) && (foundFreeCon == -1)) {
                        foundFreeCon = i;
                    } else if (_engineConnections[i].LoggedOnUser.Equals(userName) && foundSameUser == -1) {
                        foundSameUser = i;
                    } else if (!_engineConnections[i].LoggedOnUser.Equals(userName) && foundDiffUser == -1) {
                        foundDiffUser = i;
                    }
                }

                int connectionToUse = -1;
                // Preference order is same user first, which keeps the existing logon, then a free
                // connection, then one taken from another user.
                if (foundSameUser != -1) {
                    connectionToUse = foundSameUser;
                } else if (foundFreeCon != -1) {
                    connectionToUse = foundFreeCon;
                } else if (foundDiffUser != -1) {
                    connectionToUse = foundDiffUser;
                }

                if (connectionToUse != -1) {
                    AthenaPerformance.Increment("Agora.Athena", "Connection Pool Usage");
                    _engineConnections[connectionToUse].IsDynamic = false;
                    // CheckConnection disposes the connection when its engine session is no longer
                    // valid, and that also clears the logged-on user, so the user test below then
                    // sees an empty name.
                    _engineConnections[connectionToUse].CheckConnection();
                    // A connection still logged on as someone else is logged off here, and the new
                    // user must still call Logon on it.
                    if ((_engineConnections[connectionToUse].LoggedOnUser.Length > 0) && (_engineConnections[connectionToUse].LoggedOnUser != userName)) {
                        _engineConnections[connectionToUse].InternalLogoff();
                    }
                    // InUse is set while the lock is still held, so a concurrent caller cannot
                    // pick the same slot.
                    _engineConnections[connectionToUse].InUse = true;
                    return _engineConnections[connectionToUse];
                }
            }

            //No One Available, Must Make A New Connection
            AthenaPerformance.Increment("Agora.Athena", "Dynamic Connections Size");
            // This fallback runs when every pooled connection is busy. The new, unconnected
            // connection is flagged dynamic so that ReturnEngineConnection disposes it, and it is
            // never added to the pool list.
            AthenaAgoraEngineConnection newCon = new AthenaAgoraEngineConnection();
            newCon.ConnectionString = _engineConnectionString;
            newCon.IsDynamic = true;
            newCon.InUse = true;
            _dynamicConnectionCount++;
            return newCon;
        }

        /// <summary>
        /// Null and not-in-use connections are ignored, so returning the same connection twice does
        /// nothing the second time.
        /// </summary>
        public void ReturnEngineConnection(AthenaAgoraEngineConnection connection) {
            if (connection == null) {
                return;
            }

            if (!connection.InUse) {
                return;
            }

            // Logoff only clears InUse. A pooled connection keeps its session and user, so a later
            // request from the same user finds it and Logon returns at once.
            connection.Logoff();
            if (connection.IsDynamic) {
                AthenaPerformance.Decrement("Agora.Athena", "Dynamic Connections Size");
                _dynamicConnectionCount--;
                connection.Dispose();
            } else {
                AthenaPerformance.Decrement("Agora.Athena", "Connection Pool Usage");
            }
        }

        /// <summary>
        /// The count is taken under the pool lock and covers pooled connections only, not dynamic
        /// ones.
        /// </summary>
        public int PooledConnectionsInUse {
            get {
                int count = 0;
                lock (_engineConnections) {
                    for (int i = 0; i < _engineConnections.Count; i++) {
                        if (_engineConnections[i].InUse) {
                            count++;
                        }
                    }
                }
                return count;
            }
        }

        public int DynamicConnectionCount {
            get {
                return _dynamicConnectionCount;
            }
        }

        /// <summary>
        /// Each pooled connection is logged off and has its session shut down. Dynamic connections
        /// still held by callers are untouched, and the list itself is kept.
        /// </summary>
        public void Dispose() {
            for (int i = 0; i < _engineConnections.Count; i++) {
                _engineConnections[i].Dispose();
            }
        }
    }
}

namespace Agora.Athena.Connections {
    /// <summary>
    /// Only held in a list by the connection manager; this class has no state and no behaviour.
    /// </summary>
    class AthenaAgoraCacheConnection {
        //CACHE SERVER/CACHE CLIENT not Implemented
        public AthenaAgoraCacheConnection() {
        }
    }
}

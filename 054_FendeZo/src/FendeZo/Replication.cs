using System;
using AlnoLix.Replication;
using AlnoLix.Tools;
using AlnoLix.Tools.Configuration;
using System.Runtime.InteropServices;

namespace FendeZo
{
    /// <summary>
    ///This class is responsible for replication file access.
    /// </summary> 
    internal sealed class Replication
    {
        /// <summary>
        /// Thin wrapper; every call passes straight to this ObjectReplication, and its bool result
        /// is returned unchanged.
        /// </summary>
        private ObjectReplication m_objRep;

        /// <summary>
        /// Construtor of the Replication class.
        /// </summary>
        public Replication()
        {
            m_objRep = new ObjectReplication();
        }

        /// <summary>
        /// Imports a file.
        /// </summary>
        /// <param name="parentobjectID">ID of the parentobject .</param>
        /// <param name="parentObjectType">Type of the parentobject .</param>
        /// <param name="importObjectType">Type of the import object .</param>
        /// <param name="importFile">Name of the file which should be imported.</param>
        /// <returns></returns>
        public bool Import(Guid parentobjectID,  string parentObjectType,
            string importObjectType, string importFile)
        {
            return m_objRep.Import(parentobjectID, parentObjectType, importObjectType, importFile);
        }

        /// <summary>
        /// Exports a file.
        /// </summary>
        /// <param name="RepInfo">The replication information to check.</param>      
        /// <param name="exportFile">Name of the file where the result should be stored.</param>
        /// <returns></returns>
        public bool Export(ReplicationInfo RepInfo, string exportFile)
        {
            // Uses the inner information object of RepInfo, so RepInfo must not be null and should
            // have been filled, for example by LoadInfo, before export.
            return m_objRep.Export(RepInfo.ObjectReplictaionInfo, exportFile);
        }

        /// <summary>
        /// Exports a file.
        /// </summary>
        /// <param name="ObjectType">Type of the object .</param>
        /// <param name="ObjectID">ID of the exporting object .</param>
        /// <param name="exportFile">Name of the file where the result should be stored.</param>
        /// <returns></returns>
        public bool Export(string ObjectType, Guid ObjectID, string exportFile)
        {
            return m_objRep.Export(ObjectType, ObjectID, exportFile);
        }

        /// <summary>
        /// Connections are set separately for source and target; they should be set before Import
        /// or Export, which use them.
        /// </summary>
        internal void SetSourceConnection(string connString, DatabaseProviderType connType)
        {
            m_objRep.SetSourceConnection(connString, connType);
        }

        internal void SetTargetConnection(string connString, DatabaseProviderType connType)
        {
            m_objRep.SetTargetConnection(connString, connType);
        }
    }
}

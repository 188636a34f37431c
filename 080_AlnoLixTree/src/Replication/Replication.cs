/*
 * Forwards each call to the one ObjectReplication instance created in the constructor. Connections
 * set here therefore apply to later Import and Export calls on the same object.
 */
using System;
using AlnoLix.Replication;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Import and export of object definitions to a file (over the replication library).
	/// </summary>
	internal sealed class Replication
	{
		private ObjectReplication m_objRep;

		public Replication()
		{
			m_objRep = new ObjectReplication();
		}

		public bool Import(Guid parentobjectID, string parentObjectType, string importObjectType, string importFile)
		{
			return m_objRep.Import(parentobjectID, parentObjectType, importObjectType, importFile);
		}

		public bool Export(ReplicationInfo RepInfo, string exportFile)
		{
			// Exports using the header carried by RepInfo, so its ForceUpdate flag and comment are
			// written into the file.
			return m_objRep.Export(RepInfo.ObjectReplictaionInfo, exportFile);
		}

		public bool Export(string ObjectType, Guid ObjectID, string exportFile)
		{
			return m_objRep.Export(ObjectType, ObjectID, exportFile);
		}

		internal void SetSourceConnection(string connString, AlnoLix.Tools.Configuration.DatabaseProviderType connType)
		{
			m_objRep.SetSourceConnection(connString, connType);
		}

		internal void SetTargetConnection(string connString, AlnoLix.Tools.Configuration.DatabaseProviderType connType)
		{
			m_objRep.SetTargetConnection(connString, connType);
		}
	}
}

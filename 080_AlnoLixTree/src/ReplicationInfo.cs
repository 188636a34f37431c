using System;
using AlnoLix.Replication;

namespace AlnoLix.Tree
{
    /// <summary>
    /// ReplicationInfo represents the ReplicationInformation.xml of a Project or Model
    /// </summary>
    public sealed class ReplicationInfo
    {
        /// <summary>
        /// Every property of this class reads or writes through this field, so it must never be
        /// left null; each constructor and LoadInfo assign it.
        /// </summary>
        private ObjectReplicationInformation m_objRepInfo;

        /// <summary>
        /// Default constructor. Create the empty ReplicationInformation.
        /// </summary>
        public ReplicationInfo()
        {
            m_objRepInfo = new ObjectReplicationInformation();
        }
        /// <summary>
        /// Create empty replicationInformation with values.
        /// </summary>
        internal ReplicationInfo(bool ForceUpdate, Guid ObjectID, string ObjectType, string AdditionalComment)
        {
            m_objRepInfo = new ObjectReplicationInformation(ForceUpdate, ObjectID, ObjectType, AdditionalComment);
        }
        /// <summary>
        /// Create empty replicationInformation with values.
        /// </summary>
        internal ReplicationInfo(bool ForceUpdate, Guid ObjectID, string ObjectType, string ObjectName, string AdditionalComment)
        {
            m_objRepInfo = new ObjectReplicationInformation(ForceUpdate, ObjectID, ObjectType, ObjectName, AdditionalComment);
        }
        /// <summary>
        /// Load the replication information from xml-file
        /// </summary>
        public void LoadInfo(string Filename)
        {
            // Replaces the whole wrapped object, so ForceUpdate, ObjectID, ObjectType or
            // AdditionalComment set before this call are discarded.
            m_objRepInfo = ObjectReplicationInformation.LoadInfo(Filename);
        }
        /// <summary>
        /// If this is set to <b>true</b>, the object must be updated.
        /// </summary>
        public bool ForceUpdate
        {
            get { return m_objRepInfo.ForceUpdate; }
            // Writes go straight to the wrapped object, so a later LoadInfo overwrites them.
            set { m_objRepInfo.ForceUpdate = value; }
        }
        /// <summary>
        /// Last timestamp of the object.
        /// </summary>
        public DateTime LastTimestamp
        {
            get { return m_objRepInfo.LastTimestamp; }
        }
        /// <summary>
        /// The schema database.
        /// </summary>
        public string SchemaDB
        {
            get { return m_objRepInfo.SchemaDB; }
        }
        /// <summary>
        /// The ID.
        /// </summary>
        public Guid ObjectID
        {
            get { return m_objRepInfo.ObjectID; }
            set { m_objRepInfo.ObjectID = value; }
        }
        /// <summary>
        /// Type of the object.
        /// </summary>
        public string ObjectType
        {
            get { return m_objRepInfo.ObjectType; }
            set { m_objRepInfo.ObjectType = value; }
        }
        /// <summary>
        /// Current version of the ObjectPart.
        /// </summary>
        public string COSBuildVersion
        {
            get { return m_objRepInfo.COSBuildVersion; }
        }
        /// <summary>
        /// Aditional comment, e.g. the user name that created the ObjectPart with BuildCOS.
        /// </summary>
        public string AdditionalComment
        {
            get { return m_objRepInfo.AdditionalComment; }
            set { m_objRepInfo.AdditionalComment = value; }
        }
        /// <summary>
        /// Returns false, if the member is null or if no object is assigned.
        /// </summary>
        public bool ContainsInformations
        {
            // Delegates to the wrapped object, so the answer reflects whatever LoadInfo or a
            // constructor last assigned.
            get { return m_objRepInfo.ContainsInformation; }
        }

        /// <summary>
        /// Hands out the live wrapped object rather than a copy; changes made through it show up in
        /// this wrapper's properties.
        /// </summary>
        internal ObjectReplicationInformation ObjectReplictaionInfo
        {
            get { return m_objRepInfo; }
        }
    }
}

using System;
using System.Runtime.InteropServices;
using System.ComponentModel;
using AlnoLix.Tools;

namespace FendeZo
{
	/// <summary>
    ///This class is responsible for replication information.
	/// </summary> 
	[Guid("B1BEFECC-A10E-4c1c-9AF2-D74EEFF3CEE8"), ClassInterface(ClassInterfaceType.AutoDual),
	ComVisible(true), Description("This class is responsible for replication information.")]
    public sealed class ReplicationInfo
    {
        /// <summary>
        /// Every property of this class reads or writes through this object, so replacing it in
        /// LoadInfo drops all values set earlier.
        /// </summary>
        private AlnoLix.Replication.ObjectReplicationInformation m_objRepInfo;

        /// <summary>
        /// Constructor of the class.
        /// </summary> 
        public ReplicationInfo()
		{
            m_objRepInfo = new AlnoLix.Replication.ObjectReplicationInformation();
        }

        /// <summary>
        /// Constructor of the class the Replication.
        /// </summary> 
        /// <param name="ForceUpdate">Specifies if all information should be imported.</param>
        /// <param name="ObjectID">the object ID.</param>
        /// <param name="ObjectType">this type of the object which should be handled.</param>
        /// <param name="AdditionalComment">Set further information like version or comment.</param>
        internal ReplicationInfo(bool ForceUpdate, string ObjectID, string ObjectType,
            string AdditionalComment)
        {
            // ObjectID must be a valid GUID string; a null or malformed value throws from the Guid
            // constructor.
            m_objRepInfo = new AlnoLix.Replication.ObjectReplicationInformation(ForceUpdate, new Guid(ObjectID), ObjectType, AdditionalComment);
        }

        /// <summary>
        /// Constructor of the class the Replication.
        /// </summary> 
        /// <param name="ForceUpdate">Specifies if all information should be imported.</param>
        /// <param name="ObjectID">the object ID.</param>
        /// <param name="ObjectType">this type of the object which should be handled.</param>
        /// <param name="ObjectName">The object name.</param>
        /// <param name="AdditionalComment">Set further information like version or comment.</param>
        internal ReplicationInfo(bool ForceUpdate, Guid ObjectID, string ObjectType, 
            string ObjectName, string AdditionalComment)
        {
            m_objRepInfo = new AlnoLix.Replication.ObjectReplicationInformation(ForceUpdate, ObjectID, ObjectType, ObjectName, AdditionalComment);
            }

        
        /// <summary>
        /// Loads the stored infomation of the replication file. 
        /// </summary> 
        /// <param name="Filename">the export file filename.</param>
        [Description("Loads the stored infomation of the replication file, containing an project definition."),
        DispId(50000)]
        public void LoadInfo(string Filename)
        {
            // Replaces the whole information object with the one read from the file, discarding
            // ForceUpdate, ObjectID, ObjectType and AdditionalComment set before the call.
            m_objRepInfo = AlnoLix.Replication.ObjectReplicationInformation.LoadInfo(Filename);
        }
        
        /// <summary>
        /// ForceUpdate: get or set the force update flag. 
        /// </summary> 
		public bool ForceUpdate
		{
			[DispId(50001)]
			[Description("get or set the Force Udpate property.")]
			get{return m_objRepInfo.ForceUpdate;}
			set{m_objRepInfo.ForceUpdate = value;}
		}

        /// <summary>
        /// LastTimestamp: this stamp describes the last update. 
        /// </summary> 
		public DateTime LastTimestamp
		{
			[DispId(50002)]
			[Description("get the LastTimestamp property.")]
			get{return m_objRepInfo.LastTimestamp;}
		}

        /// <summary>
        /// SchemaDB: this property class contains the database schema. 
        /// </summary> 
		public string SchemaDB
		{
			[DispId(50003)]
			[Description("get the SchemaDB property.")]
			get{return m_objRepInfo.SchemaDB;}
		}
        
        /// <summary>
        /// ObjectID: set or get the ObjectID. 
        /// </summary> 
		public string ObjectID
		{
			[DispId(50004)]
			[Description("get or set the ObjectID property.")]
			get{return m_objRepInfo.ObjectID.ToString();}
			// The setter parses the string as a GUID, so an invalid value throws FormatException
			// before anything is stored.
			set{m_objRepInfo.ObjectID = new Guid(value);}
		}

        /// <summary>
        /// ObjectType: set or get the ObjectType. 
        /// </summary> 
        public string ObjectType
        {
            [DispId(50005)]
            [Description("get or set the ObjectType property.")]
            get { return m_objRepInfo.ObjectType; }
            set { m_objRepInfo.ObjectType = value; }
        }

        /// <summary>
        /// COSBuildVersion: contains the build version.
        /// </summary> 
        public string COSBuildVersion
        {
            [DispId(50006)]
            [Description("get the COSBuildVersion property.")]
            get { return m_objRepInfo.COSBuildVersion; }
        }

        /// <summary>
        /// AdditionalComment: set or get the AdditionalComment property.
        /// </summary> 
        public string AdditionalComment
        {
            // The Description text names ApplicationVersion, but the property gets and sets
            // AdditionalComment.
            [DispId(50007)]
            [Description("get the ApplicationVersion property.")]
            get { return m_objRepInfo.AdditionalComment; }
			set{m_objRepInfo.AdditionalComment=value;}
		}

        /// <summary>
        /// ContainsInformations: If a user import a project ContainsInformations show 
        /// if there are informations stored in the import file.
        /// </summary> 
        public bool ContainsInformations
        {
            [DispId(50008)]
            [Description("If a user import a project ContainsInformations show if there are informations stored in the import file.")]
            get { return m_objRepInfo.ContainsInformation; }
        }

        /// <summary>
        /// ObjectReplictaionInfo: gets the stored infomation object.
        /// </summary> 
        internal AlnoLix.Replication.ObjectReplicationInformation ObjectReplictaionInfo
        {
            // Internal and not COM-visible; Replication.Export passes this object on directly.
            [DispId(50009)]
            [Description("get the stored infomation object.")]
            get 
            {
                return m_objRepInfo;
            }
        }
    }
}

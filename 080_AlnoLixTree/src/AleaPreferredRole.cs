using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.SSOAuthentication;
using AlnoLix.ServerConnect;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class AleaPreferredRole
	/// </summary>
    public class AleaPreferredRole : DataObjectBase
    {
		#region Constants
		/// <summary>Name of this class</summary>
		internal const string CLASSNAME = "AleaPreferredRole";
		/// <summary>ObjectType of this class</summary>
		internal const string OBJECT_TYPE = "PreferredModelRoleAuthorizationObject";
		/// <summary>Whether AleaPreferredRole belongs to ObjectGroup SSO.</summary>
		internal const bool OBJECTGROUP_SSO = false;
		/// <summary>Member name for MEMBER_ID.</summary>
		internal const string MEMBER_ID = "ID";
		/// <summary>Member name for MEMBER_IDPROJECTORMODEL.</summary>
		internal const string MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";
		/// <summary>Member name for MEMBER_IDAUTHORIZATIONOBJECT.</summary>
		internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
		/// <summary>Member name for MEMBER_IDROLE.</summary>
		internal const string MEMBER_IDROLE = "IDRole";
		#endregion

		#region Public static properties
		/// <summary>Property name for ID</summary>
		static public string Property_ID
		{
			get { return MEMBER_ID; }
		}
		/// <summary>Property name for IDProjectOrModel</summary>
		static public string Property_IDProjectOrModel
		{
			get { return MEMBER_IDPROJECTORMODEL; }
		}
		/// <summary>Property name for IDAuthorizationObject</summary>
		static public string Property_IDAuthorizationObject
		{
			get { return MEMBER_IDAUTHORIZATIONOBJECT; }
		}
		/// <summary>Property name for IDRole</summary>
		static public string Property_IDRole
		{
			get { return MEMBER_IDROLE; }
		}
		#endregion

		#region Members
		/// <summary>Internal member for property ID</summary>
		private System.Guid m_ID; // not null
		/// <summary>Internal member for property IDProjectOrModel</summary>
		private System.Guid m_IDProjectOrModel; // not null
		/// <summary>Internal member for property IDAuthorizationObject</summary>
		private System.Guid m_IDAuthorizationObject; // not null
		/// <summary>Internal member for property IDRole</summary>
		private System.Guid m_IDRole; // not null
		#endregion

		#region internal methods
		/// <summary>
		/// The names here are the row columns this type reads and writes; they must match
		/// RefreshMember and UpdateMember.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			return new StringCollection {
				MEMBER_ID,
				MEMBER_IDPROJECTORMODEL,
				MEMBER_IDAUTHORIZATIONOBJECT,
				MEMBER_IDROLE
			};
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="Parent">Parent <see cref="DataCollectionBase"/>.</param>
		/// <param name="ReadOnly">Is <see cref="DataCollectionBase"/> ReadOnly.</param>
		protected internal AleaPreferredRole(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		#endregion
		public override System.Guid Identification()
		{
			return m_ID;
		}
		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}
		internal override bool IsSsoMember()
		{
			return false;
		}
		internal override bool MultipleParentType()
		{
			return true;
		}
		/// <summary>
		/// This type has no name, so every instance gives the same empty string.
		/// </summary>
		public override string IdentificationName()
		{
			// object have no identification string
			return string.Empty;
		}
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}
		/// <summary>Gets object type as a static call. </summary>
		/// <returns>Objecttype</returns>
		static public string ObjectName()
		{
			return OBJECT_TYPE;
		}

		protected override void RefreshCollections()
		{
		}
		protected override bool MakeNameUnique()
		{
			return false;
		}
		/// <summary>
		/// The ID is left alone, so a cleared object keeps its key.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			this.m_IDProjectOrModel = System.Guid.Empty;		
			this.m_IDAuthorizationObject = System.Guid.Empty;		
			this.m_IDRole = System.Guid.Empty;		
		}

		internal override bool SupportLazyLoading()
		{
			return false;
		}
		internal override void RefreshMember(DataRow dr)
		{
			// Each column goes through its text form, so any value the Guid conversion reads, in
			// any case, is accepted.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDProjectOrModel = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTORMODEL].ToString());
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
			m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
		}
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Values go to the column with the same name, so the row layout decides the position,
			// not the order of these lines.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTORMODEL)] = m_IDProjectOrModel;
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
		}
		protected override void UpdateMemberFinished()
		{
		}
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
		}
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}
		/// <summary>
		/// Only valid objects that are new or checked out are written; a failed write returns false
		/// and the others return true.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if (IsCheckedout || IsNew)
				{
					if (!Update(throwException)) return false;
				}
			}
			return true;
		}
        #region -- public properties --

		/// <summary>
		/// Gets the value of property ID.
		/// </summary>
		/// <value>
		/// Read-only property. Value may be <see cref="System.Guid.Empty"/>.
		/// </value>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}
		/// <summary>
		/// Gets a reference to the parent collection object.
		/// </summary>
		/// <value>
		/// Read-only property. Is never <i>null</i>.
		/// </value>
		/// <seealso cref="AleaPreferredRoles"/>
		public AleaPreferredRoles Parent
		{
			get
			{
				OnAccess();
				return (AleaPreferredRoles)m_Parent;
			}
		}

		/// <summary>
		/// Each call makes a new history collection through the factory, which then loads again;
		/// keep the result to reuse it.
		/// </summary>
		public AleaPreferredRoleHistories History
		{
			get
			{
				return this.Root().Factory.CreateAleaPreferredRoleHistories(this.Root(),this);
			}
		}

		/// <summary>
		/// Gets the ID of the referenced <see cref="Alea"/>.
		/// </summary>
		/// <value>
		/// <para>
		/// Type: <see cref="System.Guid"/><br></br>
		/// Read-only property outside this assembly.
		/// </para>
		/// </value>
		public System.Guid AleaID
		{
			get
			{
				return m_IDProjectOrModel;
			}
            internal set
            {
				m_IDProjectOrModel = value;
			}
		}

		/// <exception cref="AlnoLix.Tools.DWCoreEmptyArgumentException">If value is not set.</exception>
		/// <exception cref="EmptyMemberPropertyException">If there is no corresponding object reference.</exception>
		public Alea Alea
		{
			get
			{
		
				// An empty ID throws instead of returning null, so an unset link and a missing
				// object behave differently.
				if (m_IDProjectOrModel != System.Guid.Empty)
				{
					// retrieve from root, so it must not be loaded yet
					ITreeBase iTree = this.Root().Cache.GetObject(m_IDProjectOrModel);
					if ((iTree is Alea))
					{
						return (Alea)iTree;
					}
					else
					{
						Aleas col = this.Root().Factory.CreateAleas(null, this.IsReadOnly);
						// The Guid is upper-cased in the filter to match the text form used in the
						// database.
						col.Init(WC_PREFIX +"ID='" + m_IDProjectOrModel.ToString().ToUpper() + "'");
						// If the filtered load finds nothing, the Guid indexer gives null or
						// throws, as the root decides.
						return col[m_IDProjectOrModel];
					}
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "Alea");
				}
				}
			set 
			{
				// With the root setting on, the setter reloads the object before the change check.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// When the object may not change, the value is dropped without an error.
				if (CanChange(true))
				{
					if (value != null)
					{
						// An object from another root would point at data in a different store, so
						// it is rejected.
						if (this.Root() == value.Root())
						{
							m_IDProjectOrModel = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("Alea");
					}
					// Only the ID is stored; the object is fetched again on each get.
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Gets the ID of the referenced <see cref="AuthorizationObject"/>.
		/// </summary>
		/// <value>
		/// <para>
		/// Type: <see cref="System.Guid"/><br></br>
		/// Read-only property outside this assembly.
		/// </para>
		/// </value>
		public System.Guid AuthorizationObjectID
		{
			get
			{
				return m_IDAuthorizationObject;
			}
            internal set
            {
				m_IDAuthorizationObject = value;
			}
		}

		/// <exception cref="AlnoLix.Tools.DWCoreEmptyArgumentException">If value is not set.</exception>
		/// <exception cref="EmptyMemberPropertyException">If there is no corresponding object reference.</exception>
		public AuthorizationObject AuthorizationObject
		{
			get
			{
		
				// An empty ID throws; a loaded object comes from the root cache before a database
				// query.
				if (m_IDAuthorizationObject != System.Guid.Empty)
				{
					// retrieve from root, so it must not be loaded yet
					ITreeBase iTree = this.Root().Cache.GetObject(m_IDAuthorizationObject);
					if ((iTree is AuthorizationObject))
					{
						return (AuthorizationObject)iTree;
					}
					else
					{
						AuthorizationObjects col = this.Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
						col.Init(WC_PREFIX +"ID='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
						return col[m_IDAuthorizationObject];
					}
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "AuthorizationObject");
				}
				}
			// Same rules as for Alea: no change when locked, null and other roots rejected, only
			// the ID kept.
			set 
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
						{
							m_IDAuthorizationObject = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("AuthorizationObject");
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Gets the ID of the referenced <see cref="AleaRole"/>.
		/// </summary>
		/// <value>
		/// <para>
		/// Type: <see cref="System.Guid"/><br></br>
		/// Read-only property outside this assembly.
		/// </para>
		/// </value>
		public System.Guid AleaRoleID
		{
			get
			{
				return m_IDRole;
			}
            internal set
            {
				m_IDRole = value;
			}
		}

		/// <exception cref="AlnoLix.Tools.DWCoreEmptyArgumentException">If value is not set.</exception>
		/// <exception cref="EmptyMemberPropertyException">If there is no corresponding object reference.</exception>
		public AleaRole AleaRole
		{
			get
			{
		
				// An empty ID throws; a loaded role comes from the root cache before a database
				// query.
				if (m_IDRole != System.Guid.Empty)
				{
					// retrieve from root, so it must not be loaded yet
					ITreeBase iTree = this.Root().Cache.GetObject(m_IDRole);
					if ((iTree is AleaRole))
					{
						return (AleaRole)iTree;
					}
					else
					{
						AleaRoles col = this.Root().Factory.CreateAleaRoles(null, this.IsReadOnly);
						col.Init(WC_PREFIX +"ID='" + m_IDRole.ToString().ToUpper() + "'");
						return col[m_IDRole];
					}
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "AleaRole");
				}
				}
			// Same rules as for Alea: no change when locked, null and other roots rejected, only
			// the ID kept.
			set 
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
						{
							m_IDRole = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("AleaRole");
					}
					SetChanged();
				}
			}
		}

		#endregion
	} // end of class
}

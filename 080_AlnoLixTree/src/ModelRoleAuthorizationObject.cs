/*
 * Represents one stored link between a role and an authorization object, kept as the ID, IDRole
 * and IDAuthorizationObject columns. RefreshMember reads those columns from a row, and
 * UpdateMember writes them back into a row array by column position; DataMembers lists the same
 * three names. The ModelRole and AuthorizationObject properties turn the stored ids into objects,
 * looking first in the root's cache and otherwise loading a collection filtered on the id. Their
 * setters store only the target's id, after checking that both objects share one root.
 * UpdateWithChildCollections saves only the link itself, and only when it is new or checked out.
 */
using System;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

using System.Collections.Specialized;
using System.Data;
using System.Data.Sql;
using System.Data.SqlClient;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Transaction;

//**********************************************************************************
//			ModelRoleAuthorizationObject class
//**********************************************************************************
namespace AlnoLix.Tree
{
	#region ModelRoleAuthorizationObject Object
	public class ModelRoleAuthorizationObject : DataObjectBase
	{
		internal const string CLASSNAME = "ModelRoleAuthorizationObject";
		internal const string OBJECT_TYPE = "ModelRoleAuthorizationObject";
		internal const bool OBJECTGROUP_SSO  = false;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLE = "IDRole";
		internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
		private Guid m_ID;
		private Guid m_IDRole;
		private Guid m_IDAuthorizationObject;
		
		static public string Property_ID { get { return MEMBER_ID;} }
		static public string Property_IDRole { get { return MEMBER_IDROLE;} }
		static public string Property_IDAuthorizationObject { get { return MEMBER_IDAUTHORIZATIONOBJECT;} }
		
		/// <summary>
		/// Lists the three column names that this object reads and writes.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			return new StringCollection(){MEMBER_ID, MEMBER_IDROLE, MEMBER_IDAUTHORIZATIONOBJECT};
		}
		
		protected internal ModelRoleAuthorizationObject(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		override public Guid Identification() 			  { return m_ID;}
		override internal void Identification(Guid ID) 	  { m_ID = ID;}
		override internal string IdentificationColumn()   { return MEMBER_ID;}
		override internal bool IsSsoMember()              { return false;}
		override internal bool MultipleParentType()       { return true;}
		override public string IdentificationName()   	  { return string.Empty;} 
		override public string ObjectType()				  { return OBJECT_TYPE;}
		static public string ObjectName()				  { return OBJECT_TYPE;}


		override protected void RefreshCollections()
		{
			bool isCreate = ID == Guid.Empty;
		}

		override protected bool MakeNameUnique() {return false;}
		
		/// <summary>
		/// Resets the two reference ids after the base clear; m_ID is not touched here.
		/// </summary>
		override protected internal void Clear()
		{
			base.Clear();
			m_IDRole = Guid.Empty;
			m_IDAuthorizationObject = Guid.Empty;
		}
		override internal bool SupportLazyLoading() {return false;}

		/// <summary>
		/// Each column goes through ToString before DWConvertion.ToGuid.
		/// </summary>
		override internal void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
		}
			
		/// <summary>
		/// Places each field at its column's index in arr. The table must contain all three
		/// columns, because IndexOf returns -1 for a missing one and the assignment then throws.
		/// </summary>
		override protected void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)]=m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)]=m_IDRole;
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)]=m_IDAuthorizationObject;
		}
		override protected void UpdateMemberFinished()
		{
		}

		override protected void LoadLazy(DataRow dr, bool refresh)
		{
			if (IsValid) {}
		}

		override protected void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		/// <summary>
		/// Saves only when the object is valid and either checked out or new. Returns false when
		/// Update returns false, and true otherwise, including when nothing needed saving.
		/// </summary>
		override internal bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if (IsCheckedout || IsNew)
				{
					if (!Update(throwException))
						return false;
				}
			}
			return true;
		}

		#region Set-Get
		public Guid ID
		{
			get { return m_ID;}
		}
		
		public new ModelRoleAuthorizationObjects Parent
		{
			get { OnAccess(); return (ModelRoleAuthorizationObjects) m_Parent; }
		}
		
		/// <summary>
		/// Each read asks the factory for a new histories collection for this object; the result is
		/// not kept.
		/// </summary>
		public ModelRoleAuthorizationObjectHistories History
		{
			get
			{
				return Root().Factory.CreateModelRoleAuthorizationObjectHistories(Root(), this);
			}
		}
		
		/// <summary>
		/// The internal setter writes the id directly, skipping the CanChange check, the root
		/// comparison and the SetChanged call made by the ModelRole setter.
		/// </summary>
		public Guid ModelRoleID
		{
			get { return m_IDRole;}
			internal set
			{
				m_IDRole = value;
			}
		}

		/// <summary>
		/// Setting requires CanChange(true). A null value throws DWCoreEmptyArgumentException, and
		/// a role from another root throws InconsistentMemberPropertyException. Only on success is
		/// the object marked changed. OnAccess runs first only when the root allows setters to
		/// refresh the member.
		/// </summary>
		public ModelRole ModelRole
		{
			set
			{
				// N:1
				if (Root().AllowSetterToRefreshMember)
					OnAccess();

				if (CanChange(true))
				{
					if (value != null)
					{
						if (Root() == value.Root())		m_IDRole = value.Identification();	
						else
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
										ObjectType(), Root().CosID, value.Root().CosID);
					}
					else
						throw new DWCoreEmptyArgumentException("ModelRole");
					
					SetChanged();
				}
			}
					
			// Reading with an empty id throws EmptyMemberPropertyException. Otherwise the cache is
			// tried first; on a miss, a new role collection filtered to the upper-cased id is
			// loaded and the role is taken from it by id.
			get
			{
				if (m_IDRole != Guid.Empty)
				{
					ITreeBase objAux = Root().Cache.GetObject(m_IDRole);
					if (objAux is ModelRole)
						return (ModelRole) objAux;
					else
					{
						ModelRoles coll=Root().Factory.CreateModelRoles(null, IsReadOnly);
						coll.Init(WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
						return coll[m_IDRole];
					}
				}else
					throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ModelRole");
			}
		}
		
		public Guid AuthorizationObjectID
		{
			get { return m_IDAuthorizationObject;}
			internal set
			{
				m_IDAuthorizationObject = value;
			}
		}

		/// <summary>
		/// Works like ModelRole: the setter makes the same CanChange, null and root checks, and the
		/// getter uses the same cache-then-filtered-collection lookup.
		/// </summary>
		public AuthorizationObject AuthorizationObject
		{
			set
			{
				// N:1
				if (Root().AllowSetterToRefreshMember)
					OnAccess();

				if (CanChange(true))
				{
					if (value != null)
					{
						if (Root() == value.Root())		m_IDAuthorizationObject = value.Identification();	
						else
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
										ObjectType(), Root().CosID, value.Root().CosID);
					}
					else
						throw new DWCoreEmptyArgumentException("AuthorizationObject");
					
					SetChanged();
				}
			}
					
			get
			{
				if (m_IDAuthorizationObject != Guid.Empty)
				{
					ITreeBase objAux = Root().Cache.GetObject(m_IDAuthorizationObject);
					if (objAux is AuthorizationObject)
						return (AuthorizationObject) objAux;
					else
					{
						AuthorizationObjects coll=Root().Factory.CreateAuthorizationObjects(null, IsReadOnly);
						coll.Init(WC_PREFIX + "ID='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
						return coll[m_IDAuthorizationObject];
					}
				}else
					throw new EmptyMemberPropertyException(ObjectType(), Identification(), "AuthorizationObject");
			}
		}
		#endregion
	}
	#endregion
}

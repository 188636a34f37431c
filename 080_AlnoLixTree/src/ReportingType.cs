using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
namespace AlnoLix.Tree
{
	/// <summary>
	/// ReportingType remote object.
	/// </summary>
	public class ReportingType: DataObjectBase
	{// ReportingType

		#region Constants
		internal const string CLASSNAME = "ReportingType";
		internal new const string OBJECT_TYPE = "ReportingType";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_ENUM = "Enum";
		internal const string MEMBER_ENABLEUNIQUENAME = "EnableUniqueName";
		#endregion

		#region Statics
		/// <summary>
		/// Property ID.
		/// </summary>
		public static string Property_ID
		{
			get
			{
				return ReportingType.MEMBER_ID;
			}
		}

		/// <summary>
		/// Property Name.
		/// </summary>
		public static string Property_Name
		{
			get
			{
				return ReportingType.MEMBER_NAME;
			}
		}

		/// <summary>
		/// Property Description.
		/// </summary>
		public static string Property_Description
		{
			get
			{
				return ReportingType.MEMBER_DESCRIPTION;
			}
		}

		/// <summary>
		/// Property Enum.
		/// </summary>
		public static string Property_Enum
		{
			get
			{
				return ReportingType.MEMBER_ENUM;
			}
		}

		/// <summary>
		/// Property EnableUniqueName.
		/// </summary>
		public static string Property_EnableUniqueName
		{
			get
			{
				return ReportingType.MEMBER_ENABLEUNIQUENAME;
			}
		}

		#endregion

		/// <summary>
		/// Implementation for  <see cref="DataObjectBase.DataMembers"/>.
		/// </summary>
		/// <returns></returns>
		internal override StringCollection DataMembers()
		{
			// The order and spelling here must match the column names used in RefreshMember and
			// UpdateMember, since both index the row by these constants.
			return new StringCollection() {MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_ENUM, MEMBER_ENABLEUNIQUENAME};
		}

		#region Members
		private Guid m_ID = Guid.Empty;
		private string m_Name = string.Empty;
		private string m_Description = null;
		private int m_Enum;
		private bool m_EnableUniqueName;
		#endregion


		#region Checkout/Constructor
		/// <summary>
		/// User can not create ReportingType object directly, it must call its parent
		/// DataCollection (ReportingsTypes) to add a new object.
		/// </summary>
		/// <param name="Parent">Direct parent <see cref="DataCollectionBase"/> for ReportingType. </param>
		/// <param name="ReadOnly">Read-only</param>
		protected internal ReportingType(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly) 
		{
		}
		#endregion

		#region Standard ddcs interfaces
		/// <summary>
		/// Return object's ID.
		/// </summary>
		/// <returns>ID of object.</returns>		
		public override Guid Identification()
		{
			return m_ID;
		}

		/// <summary>
		/// Assigning the ID directly bypasses CanChange and SetChanged, so it does not mark the
		/// object as changed.
		/// </summary>
		internal override void Identification(Guid ID)
		{
			this.m_ID = ID;
		}

		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}
		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}

        /// <summary>
        /// Returning true lets this type sit under more than one kind of parent collection.
        /// </summary>
        internal override bool MultipleParentType()
        {
			return true;
        }
		/// <summary>
		/// Return object's name.
		/// </summary>
		/// <returns>Name of object.</returns>				
		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		}

		/// <summary>
		/// Return object's type.
		/// </summary>
		/// <returns>Type of object.</returns>				
		public override string ObjectType()
		{
			return ReportingType.OBJECT_TYPE;
		}

		/// <summary>
		/// Return object's name (static).
		/// </summary>
		/// <returns>Name of object.</returns>				
		public static string ObjectName()
		{
			return ReportingType.OBJECT_TYPE;
		}

		/// <summary>
		/// Refresh object's children collections refs.
		/// </summary>
		protected override void RefreshCollections()
		{
			// An empty ID means the object has not been initialised yet; this type has no child
			// collections, so there is nothing to refresh in either case.
			if (ID == Guid.Empty)	// because init cannot be accessed outside(internal), so:
				return;

		}	// RefreshCollections
		/// <summary>
		/// Make the name of this object unique. Implementation need override this method depends. 
		/// </summary>
		/// <returns>Return true if name is changed, else false.</returns>
		protected override bool MakeNameUnique()
		{
			// Default it does not have unique name
			return false;
		}

		/// <summary>
		/// Reset itself to NEW state.(Internal)
		/// </summary>
		protected internal override void Clear()
		{
			// The ID is left to base.Clear; only the members declared here are reset, to the same
			// defaults as the field initialisers.
			base.Clear();
			m_Name = string.Empty;
			m_Description = null;
			m_Enum = 0;
			m_EnableUniqueName = false;
		}

		/// <summary>
		/// Implementation for <see cref="DataObjectBase.SupportLazyLoading"/>.
		/// </summary>
		internal override bool SupportLazyLoading()
		{
			// Returning false means every member is read in RefreshMember, so LoadLazy and
			// FreeUnchangedLazyProperties have nothing to do.
			return false;
		}
		#endregion


		#region Access Control
		#endregion


		#region Static Methods
		#endregion
		#region Refresh/Update
		/// <summary>
		/// Implementation for  <see cref="DataObjectBase.RefreshMember"/>.
		/// </summary>
		/// <param name="dr">Source row.</param>
		internal override void RefreshMember(DataRow dr)
		{
			// Name is cast directly and must never be DBNull, while Description may be, and then
			// becomes null.
			m_ID = DWConvertion.ToGuid(dr[ReportingType.MEMBER_ID].ToString());
			m_Name = (string)dr[ReportingType.MEMBER_NAME];
			if (!(dr[ReportingType.MEMBER_DESCRIPTION] is System.DBNull))
				m_Description = (string)dr[ReportingType.MEMBER_DESCRIPTION];
			else
				m_Description = null;
			// Convert.ToInt32 throws on DBNull, so the Enum column must always hold a value.
			m_Enum = Convert.ToInt32(dr[ReportingType.MEMBER_ENUM]);
			m_EnableUniqueName = DWConvertion.ToBoolean(dr[ReportingType.MEMBER_ENABLEUNIQUENAME]);
		}// RefreshMember

		/// <summary>
		/// Implementation for <see cref="DataObjectBase.UpdateMember"/>.
		/// </summary>
		/// <param name="dt">Target DataTable.</param>
		/// <param name="arr">Target values.</param>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(ReportingType.MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(ReportingType.MEMBER_NAME)] = m_Name;
			// A null Description is written as null into the row array rather than as
			// DBNull.Value.
			arr[dt.Columns.IndexOf(ReportingType.MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(ReportingType.MEMBER_ENUM)] = m_Enum;
			arr[dt.Columns.IndexOf(ReportingType.MEMBER_ENABLEUNIQUENAME)] = m_EnableUniqueName;
		}// UpdateMember
		protected override void UpdateMemberFinished()
		{
		}

		/// <summary>
		/// Implementation for ReportingType.LoadLazy.
		/// </summary>
		/// <param name="dr">Source DataRow</param>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (!IsValid) return;
		}//LoadLazy

		/// <summary>
		/// Implementation for ReportingType.FreeUnchangedLazyProperties.
		/// </summary>
		/// <param name="recursive">Change all children recursively?</param>		
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}//FreeUnchangedLazyProperties

		/// <summary>
		/// Calling Update/DeletePermanently on children collection first.
		/// </summary>
		/// <param name="recursive">Update children collections recursively.</param>
        /// <param name="throwException">Throw exception if fail?</param>
		/// <returns>return true if both update succeed, else false</returns>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
			// Only checked-out or new objects are written, and since this type has no child
			// collections, recursive has no effect here.
			if (IsValid)
			{
				if (IsCheckedout || IsNew)
				{
					if(!Update(throwException))
						return false;
				}
			}
			return true;
		}
		#endregion

		#region Properties
		/// <summary>
		/// Get object's ID.
		/// </summary>
		public Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// Get direct parent collection object (ReportingsTypes) for ReportingType.
		/// </summary>
		public ReportingTypes Parent
		{
			get
			{
				OnAccess();
				return (ReportingTypes)base.m_Parent;
			}
		}

		/// <summary>
		/// Member property Name.
		/// </summary>
		public string Name
		{
			set
			{
				// When the root allows it, OnAccess runs first so a stale object is refreshed
				// before the new value goes in; without that, a later refresh could overwrite the
				// assignment.
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				// If CanChange rejects the edit, the value is dropped silently and the object is
				// not marked as changed.
				if (CanChange(true))
				{
					m_Name = value;
					SetChanged();
				}
			}
			get
			{
				OnAccess();
				return m_Name;
			}
		}

		/// <summary>
		/// Member property Description.
		/// </summary>
		public string Description
		{
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					m_Description = value;
					SetChanged();
				}
			}
			get
			{
				OnAccess();
				return m_Description;
			}
		}

		/// <summary>
		/// Member property Enum.
		/// </summary>
		public int Enum
		{
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					m_Enum = value;
					SetChanged();
				}
			}
			get
			{
				OnAccess();
				return m_Enum;
			}
		}

		/// <summary>
		/// Member property EnableUniqueName.
		/// </summary>
		public bool EnableUniqueName
		{
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					m_EnableUniqueName = value;
					SetChanged();
				}
			}
			get
			{
				OnAccess();
				return m_EnableUniqueName;
			}
		}

		#endregion
		#region Regular/Lazyload Children

		#endregion// Regular/Lazyload Children
		/// <summary>
		/// Get guid of ReportingType with enum.
		/// </summary>
		/// <param name="enumKey">The enum of ReportingType.</param>
		/// <returns>The guid of ReportingType which defined with meta.</returns>				
		public static Guid GetEnumID(EReportingType enumKey)
		{
			// The method returns Guid.Empty when the enum value has no public static field or the
			// field carries no EnumMetaIdentificationAttribute.
			Guid id=Guid.Empty;
			Type tt=enumKey.GetType();
			System.Reflection.FieldInfo fi= tt.GetField(enumKey.ToString(),System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public);
			if (fi != null)
			{
				object[] ai=fi.GetCustomAttributes(false);
				for(int di=0;di<ai.Length;di++)
				{
					// The exact type match means an attribute subclass would not be picked up;
					// only the first matching attribute is used.
					if (ai[di].GetType() == typeof(EnumMetaIdentificationAttribute))
					{
						// The Guid constructor throws if the attribute's ID string is not a valid
						// GUID.
						id = new Guid(((EnumMetaIdentificationAttribute)ai[di]).ID);
						break;
					}
				}
			}
			return id;
		}		
	}// ReportingType
}

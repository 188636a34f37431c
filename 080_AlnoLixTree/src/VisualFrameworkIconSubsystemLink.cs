/*
 * Represents one link row that ties a VisualFrameworkSubSystem to a VisualFrameworkAction, with
 * its own ID and two foreign-key Guids. RefreshMember fills the fields from a DataRow, and
 * UpdateMember writes them back into a row array by column name. The navigation properties resolve
 * a stored Guid through the root's object cache first, and otherwise load a collection filtered to
 * that ID. The setters check that the object can change, that the value is not null and that it
 * shares this object's root, and only then store the ID and mark the object changed.
 */
using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.Tools;
using AlnoLix.Tools.Database;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using System.Data.SqlClient;

using ServerLibrary = AlnoLix.ServerLibrary;

namespace AlnoLix.Tree
{
	///<summary>Provides methods and properties for reading/writing the X_VisualFrameworkIconSubsystemLink  Class.</summary>
	public class VisualFrameworkIconSubsystemLink: DataObjectBase
	{
		internal const string CLASSNAME = "VisualFrameworkIconSubsystemLink";
		internal const string OBJECT_TYPE = "VisualFrameworkIconSubsystemLink";
		internal const bool OBJECTGROUP_SSO = false;
		#region Attributes
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDVISUALFRAMEWORKSUBSYSTEM = "IDVisualFrameworkSubSystem";
		internal const string MEMBER_IDVISUALFRAMEWORKACTION = "IDVisualFrameworkAction";
		private System.Guid m_ID;
		private System.Guid m_IDVisualFrameworkSubSystem;
		private System.Guid m_IDVisualFrameworkAction;
		/// <summary>Returns the name of the ID member records.</summary>
		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}
		/// <summary>Returns the name of the IDVisualFrameworkSubSystem member records.</summary>
		public static string Property_IDVisualFrameworkSubSystem
		{
			get { return MEMBER_IDVISUALFRAMEWORKSUBSYSTEM; }
		}
		/// <summary>Returns the name of the IDVisualFrameworkAction member records.</summary>
		public static string Property_IDVisualFrameworkAction
		{
			get { return MEMBER_IDVISUALFRAMEWORKACTION; }
		}
		/// <summary>
		/// The names listed here are the same constants that RefreshMember and UpdateMember use as
		/// column names.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			return new StringCollection {
				MEMBER_ID,
				MEMBER_IDVISUALFRAMEWORKSUBSYSTEM,
				MEMBER_IDVISUALFRAMEWORKACTION
			};
		}
		#endregion
		#region Constructors and Destructors
		/// <summary>Don't call this method directly instead use Treefactory methods</summary>
		protected internal VisualFrameworkIconSubsystemLink(DataCollectionBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}
		#endregion
		#region Properties
		/// <summary>Returns the Identification of the current object.</summary>
		public override Guid Identification()
		{
			return m_ID;
		}
		internal override void Identification (Guid ID)
		{
			m_ID = ID;
		}
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}
		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}
		internal override bool MultipleParentType()
		{
			return true;
		}
		/// <summary>Returns the Identification name of this object.</summary>
		public override string IdentificationName()
		{
			return string.Empty;
		}
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}
		public static string ObjectName()
		{
			return "VisualFrameworkIconSubsystemLink";
		}
		protected override void RefreshCollections() {
			if(ID == Guid.Empty)
				return;
		}
		protected override bool MakeNameUnique()
		{
			return false;
		}
		protected internal override void Clear()
		{
			// Only the two foreign keys are reset here; m_ID is not.
			base.Clear();
			m_IDVisualFrameworkSubSystem = Guid.Empty;
			m_IDVisualFrameworkAction = Guid.Empty;
		}
		internal override bool SupportLazyLoading()
		{
			return false;
		}
		internal override void RefreshMember(DataRow dr)
		{
			// All three columns are converted from their string form, so each must be present in
			// the row.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDVisualFrameworkSubSystem = DWConvertion.ToGuid(dr[MEMBER_IDVISUALFRAMEWORKSUBSYSTEM].ToString());
			m_IDVisualFrameworkAction = DWConvertion.ToGuid(dr[MEMBER_IDVISUALFRAMEWORKACTION].ToString());
		}
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// DataColumnCollection.IndexOf returns -1 for a missing column, which would make this
			// array write fail, so all three columns must exist in dt.
			arr[dt.Columns.IndexOf(VisualFrameworkIconSubsystemLink.MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(VisualFrameworkIconSubsystemLink.MEMBER_IDVISUALFRAMEWORKSUBSYSTEM)] = m_IDVisualFrameworkSubSystem;
			arr[dt.Columns.IndexOf(VisualFrameworkIconSubsystemLink.MEMBER_IDVISUALFRAMEWORKACTION)] = m_IDVisualFrameworkAction;
		}
		protected override void UpdateMemberFinished()
		{
		}
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if(!IsValid)
				return;
		}
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Saves only a valid object that is checked out or new; it returns false only when
			// Update fails, and true when nothing needed saving.
			if(IsValid)
				if(IsCheckedout || IsNew)
					if(!Update(throwException))
						return false;
			return true;
		}
		#endregion
		#region Public Properties
		/// <summary><span class="XMLDocType">string</span> <span class="XMLAttribType">guid</span>
		///<p>This property has the Value property set to <span class="XMLValue">('0000000000000001-0000000000076601')</span>and returns the current attribute value of the ID member.</p></summary>
		public Guid ID
		{
			get {
				return m_ID;
			}
		}
		/// <summary>Returns the parent collection for this object.</summary>
		public VisualFrameworkIconSubsystemLinks Parent
		{
			get { 
				OnAccess();
				return(VisualFrameworkIconSubsystemLinks)m_Parent;
			}
		}
		/// <summary>Retrieves all child stamp objects contained in versioned objects.</summary>
		public VisualFrameworkIconSubsystemLinkHistories History
		{
			get {
				// Calls the factory on every read instead of keeping a cached instance.
				return Root().Factory.CreateVisualFrameworkIconSubsystemLinkHistories(Root(), this);
			}
		}
		/// <summary>(SubSetting GUID) Internal property to get value of class member IDVisualFrameworkSubSystem for use and for XML replication.</summary>
		public Guid VisualFrameworkSubSystemID
		{
			get { return m_IDVisualFrameworkSubSystem; }
			internal set { m_IDVisualFrameworkSubSystem = value; }
		}
		/// <summary>Accesses the VisualFrameworkSubSystem member attribute of child class VisualFrameworkSubSystem</summary>
		public VisualFrameworkSubSystem VisualFrameworkSubSystem
		{
			get { 
				// An empty Guid throws EmptyMemberPropertyException rather than returning null.
				if(m_IDVisualFrameworkSubSystem != Guid.Empty) {
					ITreeBase obj = Root().Cache.GetObject(m_IDVisualFrameworkSubSystem);
					if((obj is VisualFrameworkSubSystem))
						return(VisualFrameworkSubSystem)obj;
					VisualFrameworkSubSystems Collection = this.Root().Factory.CreateVisualFrameworkSubSystems(null, IsReadOnly);
					// On a cache miss, a collection is loaded that is filtered to the uppercased
					// ID, and the member is then looked up in it by Guid.
					Collection.Init(WC_PREFIX + "ID='" + m_IDVisualFrameworkSubSystem.ToString().ToUpper() + "'");
					return Collection[m_IDVisualFrameworkSubSystem];
				}
				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "VisualFrameworkSubSystem");
			}
			set {
				if(this.Root().AllowSetterToRefreshMember)
					OnAccess();
				// When CanChange returns false, nothing is stored and SetChanged is not called.
				if(CanChange(true))
				{
					if(value != null)
					{
						// A value from another root is rejected, and the exception reports both
						// roots' CosID values.
						if(Root() == value.Root())
						{
							m_IDVisualFrameworkSubSystem = value.Identification();
						}else
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
					}else
						throw new DWCoreEmptyArgumentException("VisualFrameworkSubSystem");
					// This runs only after the ID is stored; the null and root checks throw before
					// it is reached.
					SetChanged();
				}
			}
		}
		/// <summary>(SubSetting GUID) Internal property to get value of class member IDVisualFrameworkAction for use and for XML replication.</summary>
		public Guid VisualFrameworkActionID
		{
			get { return m_IDVisualFrameworkAction; }
			internal set { m_IDVisualFrameworkAction = value; }
		}
		/// <summary>Accesses the VisualFrameworkAction member attribute of child class VisualFrameworkAction</summary>
		public VisualFrameworkAction VisualFrameworkAction
		{
			get { 
				// Resolved in the same order as VisualFrameworkSubSystem: the cache first, then a
				// collection filtered to the ID.
				if(m_IDVisualFrameworkAction != Guid.Empty) {
					ITreeBase obj = Root().Cache.GetObject(m_IDVisualFrameworkAction);
					if((obj is VisualFrameworkAction))
						return(VisualFrameworkAction)obj;
					VisualFrameworkActions Collection = this.Root().Factory.CreateVisualFrameworkActions(null, IsReadOnly);
					Collection.Init(WC_PREFIX + "ID='" + m_IDVisualFrameworkAction.ToString().ToUpper() + "'");
					return Collection[m_IDVisualFrameworkAction];
				}
				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "VisualFrameworkAction");
			}
			set {
				if(this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if(CanChange(true))
				{
					if(value != null)
					{
						// Only the value's Identification is stored, so the object itself is not
						// held and is looked up again on the next read.
						if(Root() == value.Root())
						{
							m_IDVisualFrameworkAction = value.Identification();
						}else
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
					}else
						throw new DWCoreEmptyArgumentException("VisualFrameworkAction");
					SetChanged();
				}
			}
		}
		#endregion
	}
}

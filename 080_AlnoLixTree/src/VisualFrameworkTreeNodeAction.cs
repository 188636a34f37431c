using System;
using System.Data;
using System.Collections.Specialized;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// VisualFrameworkTreeNodeAction represents a semantic unit within the backend of the DevOffice system. 
	/// objects.
	/// </summary>
	public class VisualFrameworkTreeNodeAction: DataObjectBase
	{
		#region Class Constants
		
		internal const string CLASSNAME = "VisualFrameworkTreeNodeAction"; // Name of class for user in mechanisms like spawners
		internal const string OBJECT_TYPE = "VisualFrameworkTreeNodeAction";	// Name of type of object to use in SQL operations
		internal const bool OBJECTGROUP_SSO = false;	// Specifies whether to use SSO on the VisualFrameworkTreeNodeAction object

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDVISUALFRAMEWORKACTION = "IDVisualFrameworkAction";
		internal const string MEMBER_IDVISUALFRAMEWORKTREENODE = "IDVisualFrameworkTreeNode";

		#endregion // Class Constants
		#region Class properties

		/// <summary>
		/// Fast accessor to the database column name that represents the ID member 
		/// in the VisualFrameworkTreeNodeAction class
		/// </summary>		
		public static string Property_ID {
			get { return MEMBER_ID; }
		}

		/// <summary>
		/// Fast accessor to the database column name that represents the VisualFrameworkActionID member 
		/// in the VisualFrameworkTreeNodeAction class
		/// </summary>		
		public static string Property_IDVisualFrameworkAction {
			get { return MEMBER_IDVISUALFRAMEWORKACTION; }
		}

		/// <summary>
		/// Fast accessor to the database column name that represents the VisualFrameworkTreeNodeID member 
		/// in the VisualFrameworkTreeNodeAction class
		/// </summary>		
		public static string Property_IDVisualFrameworkTreeNode {
			get { return MEMBER_IDVISUALFRAMEWORKTREENODE; }
		}

		#endregion // Class properties

		#region Class methods

		/// <summary>
		/// Returns a StingCollection with all the datamembers of this object type
		/// </summary>
		/// <returns>StringCollection filled with strings of all object properties</returns>
		internal override StringCollection DataMembers() {
			return new StringCollection() { MEMBER_ID, MEMBER_IDVISUALFRAMEWORKACTION, MEMBER_IDVISUALFRAMEWORKTREENODE };
		}
		#endregion // MetaBase overrides

		#region Private/Protected members

		private System.Guid m_ID;
		private System.Guid m_IDVisualFrameworkAction;
		private System.Guid m_IDVisualFrameworkTreeNode;

		// Create only through parent
		/// <summary>
		/// VisualFrameworkTreeNodeAction Constructor
		/// </summary>
		/// <param name="Parent">Collection to which the object will belong when created. 
		/// It could be collections VisualFrameworkTreeNodeActions</param>
		/// <param name="ReadOnly">Does the collection allow write operations</param>
		protected internal VisualFrameworkTreeNodeAction(DataCollectionBase Parent, bool ReadOnly) :base(Parent, ReadOnly) {
		}

		/// <summary>
		/// Identification returns strongly typed the identification (Guid) of the object
		/// </summary>
		/// <returns>Guid with the identification of the object</returns>
		public override Guid Identification() {
			return this.m_ID;
		}

		/// <summary>
		/// Determine identification (Guid) of the object
		/// </summary>
		/// <param name="ID">Guid as the new identification of the object>/param>
		internal override void Identification(Guid ID) {
			this.m_ID = ID;
		}		
		
		/// <summary>
		/// Database columns used to contain identificationcol
		/// </summary>
		internal override string IdentificationColumn() {
			return VisualFrameworkTreeNodeAction.MEMBER_ID;
		}
		/// <summary>
		/// Is SSO enabled on the objecttype?
		/// </summary>
		/// <returns>True; if SSO is enabled on the objecttype otherwise False</returns>
		internal override bool IsSsoMember() {
			return OBJECTGROUP_SSO;
		}

		/// <summary>
		/// Does the objecttype have more than one parent type?
		/// </summary>
		/// <returns>Always true</returns>
		internal override bool MultipleParentType() {
			return true;
		}

		/// <summary>
		/// The override of IdentificationName is supposed to return the name of the object used mainly for the ToString method.
		/// If the object does not have a name property then gracefully return String.Empty
		/// </summary>
		/// <returns>String with the name of the object</returns>
		public override string IdentificationName() {
			return string.Empty;
		}
		/// <summary>
		/// Database table name for the VisualFrameworkTreeNodeAction object
		/// </summary>
		/// <returns>"VisualFrameworkTreeNodeAction" - the name of the database table and also the name of the object</returns>
		public override string ObjectType() {
			return VisualFrameworkTreeNodeAction.OBJECT_TYPE;
		}
		/// <summary>
		/// Method to extract the type of the object without requiring an instance of VisualFrameworkTreeNodeAction
		/// </summary>
		/// <returns>"VisualFrameworkTreeNodeAction" - the short classname of the object</returns>
		public static string ObjectName() {
			return VisualFrameworkTreeNodeAction.CLASSNAME;
		}
		/// <summary>
		/// The method should be overridden in order to refresh all collections of data usually lazy loaded within the object
		/// </summary>
		protected override void RefreshCollections() {
			// Empty on purpose, because this type has no child collections to reload.
			if (this.ID != Guid.Empty) {
			}
		}
		/// <summary>
		/// The override of MakeNameUnique insures that the maintenance of uniqueness of "name" of the object returns false as this object has no Name property
		/// </summary>
		/// <returns>Always returns false as this object does not have the concept of a name</returns>
		protected override bool MakeNameUnique() {

      // no name
			return false;
		}
		/// <summary>
		/// Clear must reset all properties in the object. This is used by the Refresh method for re-reading the object from the database
		/// </summary>
		protected internal override void Clear() {
			// The ID is left to base.Clear; only the two reference Guids are reset here.
			base.Clear();
			this.m_IDVisualFrameworkAction = Guid.Empty;
			this.m_IDVisualFrameworkTreeNode = Guid.Empty;
		}

		/// <summary>
		/// Lazy load all members not initially read in the filling of the class from the database. 
		/// Not supported, as this object has no lazy loaded members
		/// </summary>
		internal override bool SupportLazyLoading() {
			return false;
		}
		/// <summary>
		/// RefreshMember is used to initialize all properties (members) using data from a DataRow.
		/// </summary>
		/// <param name="dr">DataRow off which to initialize the object properties</param>
		internal override void RefreshMember(DataRow dr) { 
	
			// Get fields
			this.m_ID = DWConvertion.ToGuid(dr[VisualFrameworkTreeNodeAction.MEMBER_ID].ToString());
			// The Guid text is stored in the row and converted by DWConvertion.ToGuid.
			this.m_IDVisualFrameworkAction = DWConvertion.ToGuid(dr[VisualFrameworkTreeNodeAction.MEMBER_IDVISUALFRAMEWORKACTION].ToString());
			this.m_IDVisualFrameworkTreeNode = DWConvertion.ToGuid(dr[VisualFrameworkTreeNodeAction.MEMBER_IDVISUALFRAMEWORKTREENODE].ToString());
		}
		/// <summary>
		/// UpdateMember is called when constructing the insert or update database operations and sets up the fields of the DataTable parsed from
		/// the Insert or Update method or DataDispatcher pr. specification
		/// </summary>
		/// <param name="dt">DataTable which will be transmitted to either Update or Insert method later on</param>
		/// <param name="arr">ObjectArray which is the ItemArray of the DataRow inserted indo the DataTable</param>
		protected override void UpdateMember(DataTable dt, ref object[] arr) {
			// Set fields
			arr[dt.Columns.IndexOf(VisualFrameworkTreeNodeAction.MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(VisualFrameworkTreeNodeAction.MEMBER_IDVISUALFRAMEWORKACTION)] = this.m_IDVisualFrameworkAction;
			arr[dt.Columns.IndexOf(VisualFrameworkTreeNodeAction.MEMBER_IDVISUALFRAMEWORKTREENODE)] = this.m_IDVisualFrameworkTreeNode;
		}

		/// <summary>
		/// UpdateMemberFinished is called once all Insert or Update database operations have been performed. It should
		/// update all values from a complex nature (how to read values into the object is specified in the RefreshMember method).
		/// </summary>
		protected override void UpdateMemberFinished() {
		}
		/// <summary>
		/// LoadLazy is a central method for setting up all lazy loaded properties on the object. It will assume that not IsValid and as such
		/// read the object data from the database using a constructed on the using AccessMechanism to form the correct datarow.
		/// </summary>
		/// <param name="dr">DataRow from which the value should be initialized</param>
		/// <param name="refresh">Should the lazy loaded member with value be refreshed? This difference can optimize SQL performance</param>
		protected override void LoadLazy(DataRow dr, bool refresh) {
			if(!this.IsValid) {
			}
		}
		/// <summary>
		/// FreeUnchangedLazyProperties must loop through all lazy load properties and free (unload) values that have not
		/// been changed by the user. That being Dirty == false. It is called before a refresh and must refresh all children of the object 
		/// unless the children are IsValid ==  false.
		/// </summary>
		/// <param name="recursive">Is the freeing supposed to be to end of children rather than just to the first lazy object value. If recursive all values in the end of the
		///	reference tree will be emptied before the refresh</param>
		protected override void FreeUnchangedLazyProperties(bool recursive) {
			if (recursive) {
			}
		}	
		/// <summary>
		/// UpdateWithChildCollections is called by the Update method to ensure recursive update of all collections that have been changed.
		/// This is used by the main update method which persistes all changes in the object to the database.
		/// </summary>
		/// <param name="recursive">Is the Update method is called with recursive parameter to true then lazy loaded children should be evaluated</param>
		/// <param name="throwException">Does the method throw the normal Exception when an error occurs - is an update of child collections is to be protected</param>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException) {
			// Has no child collections, so it only saves itself, and only if it is loaded and
			// either checked out or new.
			if(this.IsValid) {
				// Update dirty / New objects

				if(this.IsCheckedout || this.IsNew) { 
					if(!this.Update(throwException))
						return false;
				}
			}
			return true;
		}
		#endregion // Private members
		#region Public properties

    /// <summary>
		/// ID property as defined in interface ITreeBase
		/// </summary>
		public System.Guid ID {
			get {
				return this.m_ID;
			}
		}

		/// <summary>
		/// Strongly typed accessor to the containing collection.
		/// Should really only be used internally in the framework itself
		/// </summary>
		public VisualFrameworkTreeNodeActions Parent {
			get {
				this.OnAccess();
				return (VisualFrameworkTreeNodeActions)this.m_Parent;
			}
		}

		/// <summary>
		/// Historic states of VisualFrameworkTreeNodeAction
		/// </summary>
		public VisualFrameworkTreeNodeActionHistories History {
			// A new history collection is made from the factory on every read; keep the result if
			// it is used more than once.
			get {
				return this.Root().Factory.CreateVisualFrameworkTreeNodeActionHistories(this.Root(), this);
			}
		}
		/// <summary>Internally maintained property</summary>
		public System.Guid VisualFrameworkActionID {
			get { return this.m_IDVisualFrameworkAction; }
			internal set { this.m_IDVisualFrameworkAction = value; }
		}
		/// <summary>
		/// Reference object VisualFrameworkAction exposed through a live object reference
		/// </summary>
		public VisualFrameworkAction VisualFrameworkAction {
			get {
				// A cache hit is returned directly; otherwise the action is loaded by ID with a
				// where clause, in the same read-only mode as this object.
				if(m_IDVisualFrameworkAction != System.Guid.Empty) {
					ITreeBase Obj = Root().Cache.GetObject(m_IDVisualFrameworkAction);
					if(Obj is VisualFrameworkAction)
						return (VisualFrameworkAction)Obj;
					VisualFrameworkActions visualframeworkactions = this.Root().Factory.CreateVisualFrameworkActions(null, this.IsReadOnly);
					// The Guid is upper-cased in the where clause to match the stored form.
					visualframeworkactions.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDVisualFrameworkAction.ToString().ToUpper() + "'");
					return visualframeworkactions[m_IDVisualFrameworkAction];
				}
				// An empty reference throws instead of returning null.
				throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "VisualFrameworkAction");
			}
			set {
				if (this.Root().AllowSetterToRefreshMember)
					this.OnAccess();

				if (this.CanChange(true)) {
					if(value != null) {
						// The action must share this object's Root, since only its Guid is stored;
						// null and foreign roots throw.
						if (this.Root() == value.Root()) {
							m_IDVisualFrameworkAction = value.Identification();
						} else {
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
								ObjectType(), Root().CosID, value.Root().CosID);
						}
					} else {
						throw new DWCoreEmptyArgumentException("VisualFrameworkAction");
					}
					// Marks the object for saving only after the new ID has been accepted.
					SetChanged();
				}
			}
		}

		/// <summary>Internally maintained property</summary>
		public System.Guid VisualFrameworkTreeNodeID {
			get { return this.m_IDVisualFrameworkTreeNode; }
			internal set { this.m_IDVisualFrameworkTreeNode = value; }
		}
		/// <summary>
		/// Reference object VisualFrameworkTreeNode exposed through a live object reference
		/// </summary>
		public VisualFrameworkTreeNode VisualFrameworkTreeNode {
			get {
				if(m_IDVisualFrameworkTreeNode != System.Guid.Empty) {
					// Same lookup as VisualFrameworkAction: cache first, then a by-ID load with
					// the upper-cased Guid.
					ITreeBase Obj = Root().Cache.GetObject(m_IDVisualFrameworkTreeNode);
					if(Obj is VisualFrameworkTreeNode)
						return (VisualFrameworkTreeNode)Obj;
					VisualFrameworkTreeNodes visualframeworktreenodes = this.Root().Factory.CreateVisualFrameworkTreeNodes(null, this.IsReadOnly);
					visualframeworktreenodes.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDVisualFrameworkTreeNode.ToString().ToUpper() + "'");
					return visualframeworktreenodes[m_IDVisualFrameworkTreeNode];
				}
				throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "VisualFrameworkTreeNode");
			}
			set {
				if (this.Root().AllowSetterToRefreshMember)
					this.OnAccess();

				if (this.CanChange(true)) {
					if(value != null) {
						// The node must belong to the same Root, because only its Guid is kept.
						if (this.Root() == value.Root()) {
							m_IDVisualFrameworkTreeNode = value.Identification();
						} else {
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
								ObjectType(), Root().CosID, value.Root().CosID);
						}
					} else {
						throw new DWCoreEmptyArgumentException("VisualFrameworkTreeNode");
					}
					SetChanged();
				}
			}
		}
		#endregion
	}	
}

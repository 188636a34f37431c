using System;
using System.Data;
using System.Collections.Specialized;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// VisualFrameworkToolBarItemType represents a semantic unit within the backend of the DevOffice system. 
	/// objects.
	/// </summary>
	public class VisualFrameworkToolBarItemType: DataObjectBase
	{
		#region Class Constants
		
		internal const string CLASSNAME = "VisualFrameworkToolBarItemType"; // Name of class for user in mechanisms like spawners
		internal const string OBJECT_TYPE = "VisualFrameworkToolBarItemType";	// Name of type of object to use in SQL operations
		internal const bool OBJECTGROUP_SSO = false;	// Specifies whether to use SSO on the VisualFrameworkToolBarItemType object

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_ENUM = "Enum";

		#endregion // Class Constants
		#region Class properties

		/// <summary>
		/// Fast accessor to the database column name that represents the ID member 
		/// in the VisualFrameworkToolBarItemType class
		/// </summary>		
		public static string Property_ID {
			get { return MEMBER_ID; }
		}

		/// <summary>
		/// Fast accessor to the database column name that represents the Name member 
		/// in the VisualFrameworkToolBarItemType class
		/// </summary>		
		public static string Property_Name {
			get { return MEMBER_NAME; }
		}

		/// <summary>
		/// Fast accessor to the database column name that represents the Description member 
		/// in the VisualFrameworkToolBarItemType class
		/// </summary>		
		public static string Property_Description {
			get { return MEMBER_DESCRIPTION; }
		}

		/// <summary>
		/// Fast accessor to the database column name that represents the Enum member 
		/// in the VisualFrameworkToolBarItemType class
		/// </summary>		
		public static string Property_Enum {
			get { return MEMBER_ENUM; }
		}

		#endregion // Class properties

		#region Class methods

		/// <summary>
		/// Returns a StingCollection with all the datamembers of this object type
		/// </summary>
		/// <returns>StringCollection filled with strings of all object properties</returns>
		internal override StringCollection DataMembers() {
			return new StringCollection() { MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_ENUM };
		}
		#endregion // MetaBase overrides

		#region Private/Protected members

		private System.Guid m_ID;
		private string m_Description;
		private int m_Enum;
		private string m_Name = string.Empty;
		// Create only through parent
		/// <summary>
		/// VisualFrameworkToolBarItemType Constructor
		/// </summary>
		/// <param name="Parent">Collection to which the object will belong when created. 
		/// It could be collections VisualFrameworkToolBarItemTypes</param>
		/// <param name="ReadOnly">Does the collection allow write operations</param>
		protected internal VisualFrameworkToolBarItemType(DataCollectionBase Parent, bool ReadOnly) :base(Parent, ReadOnly) {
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
			return VisualFrameworkToolBarItemType.MEMBER_ID;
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
			// OnAccess runs first so the name is loaded before it is returned for display.
			this.OnAccess();
			return this.m_Name;
		}
		/// <summary>
		/// Database table name for the VisualFrameworkToolBarItemType object
		/// </summary>
		/// <returns>"VisualFrameworkToolBarItemType" - the name of the database table and also the name of the object</returns>
		public override string ObjectType() {
			return VisualFrameworkToolBarItemType.OBJECT_TYPE;
		}
		/// <summary>
		/// Method to extract the type of the object without requiring an instance of VisualFrameworkToolBarItemType
		/// </summary>
		/// <returns>"VisualFrameworkToolBarItemType" - the short classname of the object</returns>
		public static string ObjectName() {
			return VisualFrameworkToolBarItemType.CLASSNAME;
		}
		/// <summary>
		/// The method should be overridden in order to refresh all collections of data usually lazy loaded within the object
		/// </summary>
		protected override void RefreshCollections() {
			// Empty on purpose, because this type has no child collections.
			if (this.ID != Guid.Empty) {
			}
		}
		/// <summary>
		/// The override of MakeNameUnique returns false as the uniqueness of the name of this object is not maintained
		/// </summary>
		/// <returns>Always returns false</returns>
		protected override bool MakeNameUnique() {

			return false;
		}
		/// <summary>
		/// Clear must reset all properties in the object. This is used by the Refresh method for re-reading the object from the database
		/// </summary>
		protected internal override void Clear() {
			base.Clear();
			// Name goes back to empty text and Description to null, the same defaults
			// RefreshMember uses for missing values.
			this.m_Name = string.Empty;
			this.m_Description = null;
			this.m_Enum = 0;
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
			this.m_ID = DWConvertion.ToGuid(dr[VisualFrameworkToolBarItemType.MEMBER_ID].ToString());
			// Name is cast directly, so a DBNull in the column throws; Description alone may be
			// null.
			this.m_Name = (string) dr[VisualFrameworkToolBarItemType.MEMBER_NAME];
			if(!(dr[VisualFrameworkToolBarItemType.MEMBER_DESCRIPTION] is DBNull))
				this.m_Description = (string) dr[VisualFrameworkToolBarItemType.MEMBER_DESCRIPTION];
			else
				this.m_Description = null;
			// The Enum column is converted with Convert.ToInt32, so any numeric database type is
			// accepted.
			this.m_Enum = Convert.ToInt32(dr[VisualFrameworkToolBarItemType.MEMBER_ENUM]);
		}
		/// <summary>
		/// UpdateMember is called when constructing the insert or update database operations and sets up the fields of the DataTable parsed from
		/// the Insert or Update method or DataDispatcher pr. specification
		/// </summary>
		/// <param name="dt">DataTable which will be transmitted to either Update or Insert method later on</param>
		/// <param name="arr">ObjectArray which is the ItemArray of the DataRow inserted indo the DataTable</param>
		protected override void UpdateMember(DataTable dt, ref object[] arr) {
			// Set fields
			arr[dt.Columns.IndexOf(VisualFrameworkToolBarItemType.MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(VisualFrameworkToolBarItemType.MEMBER_NAME)] = this.m_Name;
			// A null Description is placed in the row as null, not DBNull.
			arr[dt.Columns.IndexOf(VisualFrameworkToolBarItemType.MEMBER_DESCRIPTION)] = this.m_Description;
			arr[dt.Columns.IndexOf(VisualFrameworkToolBarItemType.MEMBER_ENUM)] = this.m_Enum;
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
		public VisualFrameworkToolBarItemTypes Parent {
			get {
				this.OnAccess();
				return (VisualFrameworkToolBarItemTypes)this.m_Parent;
			}
		}
		/// <summary>
		/// Management of property Name of type string with
		/// database name Name
		/// </summary>
		public string Name {
			get { 
				this.OnAccess();
				return this.m_Name; 
			}
			set {
				// When the root allows it, OnAccess loads the record before a change, so the later
				// load does not overwrite the new value.
				if (this.Root().AllowSetterToRefreshMember)
					this.OnAccess();

				if (this.CanChange(true)) {
					this.m_Name = value;
					this.SetChanged();
				}
			}
		}
		/// <summary>
		/// Management of property Description of type string with
		/// database name Description
		/// and allowing for null values (null == Nothing)
		/// </summary>
		public string Description {
			get { 
				this.OnAccess();
				return this.m_Description; 
			}
			set {
				if (this.Root().AllowSetterToRefreshMember)
					this.OnAccess();

				if (this.CanChange(true)) {
					this.m_Description = value;
					this.SetChanged();
				}
			}
		}
		/// <summary>
		/// Management of property Enum of type int with
		/// database name Enum
		/// </summary>
		public int Enum {
			get { 
				this.OnAccess();
				return this.m_Enum; 
			}
			set {
				if (this.Root().AllowSetterToRefreshMember)
					this.OnAccess();

				if (this.CanChange(true)) {
					this.m_Enum = value;
					this.SetChanged();
				}
			}
		}
		/// <summary>
		/// Returns a registered enum Guid value
		/// </summary>
		/// <param name="enumKey">An instance of the enum in question</param>
		/// <returns>An empty Guid if enum doesn't exist in the database, otherwise it will return the value of the database object</returns>
		public static Guid GetEnumID(EVisualFrameworkToolBarItemType enumKey)
		{
			// Reads the EnumMetaIdentificationAttribute on the enum field; a field without it
			// returns Guid.Empty.
			Guid result = Guid.Empty;
			Type type = enumKey.GetType();
			// A value that names no public static field, such as a combined flag value, gives a
			// null FieldInfo and an empty Guid.
			System.Reflection.FieldInfo fi = type.GetField(enumKey.ToString(), System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public);
			if(fi != null)
			{
				object[] attrs = fi.GetCustomAttributes(false);
				for(int i = 0; i < attrs.Length; i++)
				{
					// Requires the exact attribute type, so subclasses of the attribute are not
					// matched.
					if(attrs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
					{
						// The attribute's ID must be a valid Guid string or the constructor
						// throws.
						result = new Guid((attrs[i] as EnumMetaIdentificationAttribute).ID);
						break;
					}
				}
			}
			return result;
		}
		#endregion
	}	
}

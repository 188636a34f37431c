/*
 * Data object for one property value that belongs to a manual SSO user. Three GUID columns, its
 * own ID plus the property definition and the owning user, are read on every refresh, while the
 * string, XML and binary values are loaded lazily. Each lazy value has a loaded flag and a changed
 * flag. LoadLazy fills the values from a row and setters mark them loaded and changed.
 * UpdateMember writes all six columns, UpdateMemberFinished clears the changed flags, and
 * FreeUnchangedLazyProperties drops values that are loaded but unchanged. The definition and user
 * objects are resolved from the root's cache or, failing that, through a collection filtered on
 * their ID.
 */
using System;
using System.Data;
using System.Collections.Specialized ;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using System.IO;


namespace AlnoLix.Tree
{
	/// <summary>
	/// Objektklasse <see cref="SsoManualUserPropertyValue"/>.<br></br>
	/// Additional Description : Wert einer PropertyDefinition für ein SsoManualUser-Objekt.<br></br>
	/// </summary>

	public class SsoManualUserPropertyValue : DataObjectBase
	{
		/// <summary>
		/// name of the class from configuration file
		/// The Name of the Class
		/// </summary>
		internal const string CLASSNAME = "SsoManualUserPropertyValue";
		/// <summary>
		/// Der Name für den Objekttypen
		/// </summary>
		internal const string OBJECT_TYPE = "SsoPropertyValue";
		/// <summary>
		/// Marker für Gruppenzugehörigkeit zu SSO.
		/// </summary>
		internal const bool  OBJECTGROUP_SSO = true;
		
		#region member Properties

		/// <summary>
		/// Each MEMBER_ constant is the data column name for the field below it, used both to read
		/// rows and to place values in the update array.
		/// </summary>
		internal const string	MEMBER_ID	= "ID";
		private System.Guid		m_ID;
		internal const string	MEMBER_IDSSOPROPERTYDEFINITION	= "IDSsoPropertyDefinition";
		private System.Guid		m_IDSsoPropertyDefinition;
		internal const string	MEMBER_IDCOMBAUTHOBJ	= "IDCombAuthObj";
		private System.Guid		m_IDCombAuthObj;
		internal const string	MEMBER_STRINGVALUE	= "StringValue";
		private string		m_StringValue;
		/// <summary>
		/// The Lazy flag means the value has been loaded or set; the Changed flag means it was set
		/// and not yet written back.
		/// </summary>
		private bool		m_Lazy_StringValue	=false;
		private bool		m_Changed_StringValue	= false;
		internal const string	MEMBER_XMLVALUE	= "XmlValue";
		private string		m_XmlValue;
		private bool		m_Lazy_XmlValue	=false;
		private bool		m_Changed_XmlValue	= false;
		internal const string	MEMBER_BINARYVALUE	= "BinaryValue";
		private byte[]          m_BinaryValue;
		private bool		m_Lazy_BinaryValue	=false;
		private bool		m_Changed_BinaryValue	= false;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}
		public static string Property_IDSsoPropertyDefinition
		{
			get { return MEMBER_IDSSOPROPERTYDEFINITION; }
		}
		public static string Property_IDCombAuthObj
		{
			get { return MEMBER_IDCOMBAUTHOBJ; }
		}
		public static string Property_StringValue
		{
			get { return MEMBER_STRINGVALUE; }
		}
		public static string Property_XmlValue
		{
			get { return MEMBER_XMLVALUE; }
		}
		public static string Property_BinaryValue
		{
			get { return MEMBER_BINARYVALUE; }
		}

		#endregion

		#region Konstruktoren...
		internal override StringCollection DataMembers()
		{
			// Lists the six columns in the same order as the member fields.
			return new StringCollection() {MEMBER_ID,MEMBER_IDSSOPROPERTYDEFINITION,MEMBER_IDCOMBAUTHOBJ,MEMBER_STRINGVALUE,MEMBER_XMLVALUE,MEMBER_BINARYVALUE};
		}

		protected internal SsoManualUserPropertyValue(DataCollectionBase Parent,bool ReadOnly ):base(Parent,ReadOnly){}

		#endregion 

		#region Überschriebene Basisroutinen ...
		public override Guid Identification()
		{
			return this.m_ID;
		}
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
		internal override bool MultipleParentType()
		{
			return true;
		}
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
			return OBJECT_TYPE;
		}
		protected override void RefreshCollections()
		{
			if(ID==Guid.Empty){return;}
		}
		
		
		protected override bool MakeNameUnique()
		{
			return false;
		}

		protected internal override void Clear()
		{
			// The ID is kept while the references and the lazy values with their flags are reset,
			// so the object stays under the same identity.
			base.Clear();
			
			this.m_IDSsoPropertyDefinition = Guid.Empty;
			this.m_IDCombAuthObj = Guid.Empty;
			
			this.m_StringValue = null;
			this.m_XmlValue = null;
			this.m_BinaryValue = null;
			this.m_Lazy_StringValue = false;
			this.m_Lazy_XmlValue = false;
			this.m_Lazy_BinaryValue = false;
			this.m_Changed_StringValue = false;
			this.m_Changed_XmlValue = false;
			this.m_Changed_BinaryValue = false;
		}
		
		internal override bool SupportLazyLoading()
		{
			return true;
		}


		internal override void RefreshMember(DataRow dr)
		{
			// ToGuid is applied to the text of each column, so the IDs are parsed from their
			// string form.
			this.m_ID = dr[MEMBER_ID].ToString().ToGuid();
			
			this.m_IDSsoPropertyDefinition = dr[MEMBER_IDSSOPROPERTYDEFINITION].ToString().ToGuid();
			this.m_IDCombAuthObj = dr[MEMBER_IDCOMBAUTHOBJ].ToString().ToGuid();
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// A lazy value never read is still null in its field, and all three fields are copied
			// into the array below.
			if(!this.LazyLoaded())
			{
				LoadLazyProperties(true); // Lazy Loade um vorhandene Werte nicht zu verlieren
			}
			
			// Columns are located by name with IndexOf, so the array layout follows the table and
			// not the field order.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDSSOPROPERTYDEFINITION)] = this.m_IDSsoPropertyDefinition;
			arr[dt.Columns.IndexOf(MEMBER_IDCOMBAUTHOBJ)] = this.m_IDCombAuthObj;
			arr[dt.Columns.IndexOf(MEMBER_STRINGVALUE)] = this.m_StringValue;
			arr[dt.Columns.IndexOf(MEMBER_XMLVALUE)] = this.m_XmlValue;
			arr[dt.Columns.IndexOf(MEMBER_BINARYVALUE)] = this.m_BinaryValue;
		}
		
		protected override void UpdateMemberFinished()
		{
			// Clearing the changed flags lets FreeUnchangedLazyProperties release these values
			// after the update.
			this.m_Changed_StringValue = false;
			this.m_Changed_XmlValue = false;
			this.m_Changed_BinaryValue = false;
		}


		protected override void LoadLazy(DataRow dr,bool refresh)
		{
			// An invalid object keeps whatever lazy values it already has.
			if(!IsValid){return;}
			
			// A value is read if not yet loaded, or again when refresh is true. A refresh
			// therefore replaces a value set through the setter and clears its changed flag.
			if(!this.m_Lazy_StringValue || (this.m_Lazy_StringValue && refresh!=false ))
			{
				// DBNull becomes null; any other value is cast directly to string, so a column of
				// another type throws InvalidCastException.
				if(!(dr[MEMBER_STRINGVALUE] is DBNull))
					this.m_StringValue = (string) dr[MEMBER_STRINGVALUE];
				else
					this.m_StringValue = null;
				this.m_Lazy_StringValue = true;
				this.m_Changed_StringValue = false;
			}
			if(!this.m_Lazy_XmlValue || (this.m_Lazy_XmlValue && refresh!=false ))
			{
				if(!(dr[MEMBER_XMLVALUE] is DBNull))
					this.m_XmlValue = (string) dr[MEMBER_XMLVALUE];
				else
					this.m_XmlValue = null;
				this.m_Lazy_XmlValue = true;
				this.m_Changed_XmlValue = false;
			}
			if(!this.m_Lazy_BinaryValue || (this.m_Lazy_BinaryValue && refresh!=false))
			{
				if (!(dr[MEMBER_BINARYVALUE] is DBNull))
				{
					this.m_BinaryValue = (byte[])dr[MEMBER_BINARYVALUE];
				}
				else
				{
					this.m_BinaryValue = null;
				}
				this.m_Lazy_BinaryValue = true;
				this.m_Changed_BinaryValue = false;
			}
		}
		
		protected override void FreeUnchangedLazyProperties(bool Recursive)
		{
			// Only values that were loaded and not changed are dropped. A changed value stays
			// until it is written, and clearing the loaded flag marks a dropped value for loading
			// again.
			if(this.m_Lazy_StringValue && !this.m_Changed_StringValue)
			{
				this.m_Lazy_StringValue = false;
				this.m_StringValue = null;
			}
			if(this.m_Lazy_XmlValue && !this.m_Changed_XmlValue)
			{
				this.m_Lazy_XmlValue = false;
				this.m_XmlValue = null;
			}
			if(this.m_Lazy_BinaryValue && !this.m_Changed_BinaryValue)
			{
				this.m_Lazy_BinaryValue = false;
				this.m_BinaryValue = null;
			}
		}

		/// <summary>
		/// <see cref="AlnoLix.Tree.DataObjectBase.UpdateWithChildCollections"/>
		/// </summary>
		internal override bool UpdateWithChildCollections(bool Recursive, bool throwException)
		{
			// update parent if parent is also valid
			if (IsValid)
			{
				// Only a checked-out or new object is written; an invalid object, or one that is
				// neither, counts as success and returns true.
				if (IsCheckedout || IsNew)
				{
					if (!Update(throwException))
					{return false;}
				}
			}	
			return true;
		}
		#endregion

		#region Manuell eingefügter Code

		#region Properties Attribute

		public System.Guid ID
		{
			get
			{
				
				return this.m_ID;
			}
		}
		public SsoManualUserPropertyValues Parent
		{
			get 
			{
				this.OnAccess();
				// Throws InvalidCastException if the parent collection is of another type.
				return (SsoManualUserPropertyValues) this.m_Parent;
			}
		}

		/// <summary>
		/// Zugriff auf alle History-Einträge des Objekts.
		/// </summary>
		public SsoManualUserPropertyValueHistories History
		{
			get
			{
				// The factory is called on every access; the result is not cached here.
				return this.Root().Factory.CreateSsoManualUserPropertyValueHistories(this.Root(),this);
			}
		}
		public System.Guid SsoPropertyDefinitionID 
		{
			get
			{
				
				return this.m_IDSsoPropertyDefinition;
			}
			// The internal setter stores the ID without CanChange or SetChanged, so no change is
			// recorded.
			internal set
			{
				
				this.m_IDSsoPropertyDefinition = value;
			}
		}

		public SsoPropertyDefinition SsoPropertyDefinition 
		{
			get
			{
				this.OnAccess();
				if( this.m_IDSsoPropertyDefinition != Guid.Empty)
				{
					// The cache is asked first; anything not found there or of another type leads
					// to a query for the definition by ID.
					ITreeBase objElement = this.Root().Cache.GetObject(this.m_IDSsoPropertyDefinition);
					if(objElement is SsoPropertyDefinition)
					{
						return (SsoPropertyDefinition) objElement;
					}
					else
					{
						AlnoLix.Tree.SsoPropertyDefinitions objects = this.Root().Factory.CreateSsoPropertyDefinitions(null,this.IsReadOnly);
						// The filter compares the definition's ID property with this GUID in upper
						// case, and the GUID indexer of the result then returns the object.
						objects.Init(AlnoLix.Tree.DataObjectBase.WC_PREFIX + AlnoLix.Tree.SsoPropertyDefinition.Property_ID +"='" +this.m_IDSsoPropertyDefinition.ToString().ToUpper() +"'" );
						return objects[this.m_IDSsoPropertyDefinition];
					}
				}
				else
				{
					// An unset definition reference is an error here, while CombAuthObj returns
					// null in the same case.
					throw new AlnoLix.Tree.EmptyMemberPropertyException( ObjectType(), Identification(),   "SsoPropertyDefinition");
				}
				
			}
			set
			{
				if (Root().AllowSetterToRefreshMember) { OnAccess(); }
				// If CanChange(true) refuses, the setter returns without storing or marking
				// anything.
				if (!CanChange(true)) {return;}
				if (value != null)
				{
					// Only an object from the same root is accepted; a foreign one raises
					// InconsistentMemberPropertyException with both roots' CosID.
					if(this.Root() == value.Root())
					{
						this.m_IDSsoPropertyDefinition = value.Identification();
					}
					else
					{
						throw new AlnoLix.Tree.InconsistentMemberPropertyException(AlnoLix.Tree.InconsistentMemberPropertyException.Property.Root,ObjectType(),this.Root().CosID, value.Root().CosID ) ; // Inkonsitent's CID's:
					}
				}
				else
				{
					// Null cannot clear the reference; it throws instead.
					throw new AlnoLix.Tools.DWCoreEmptyArgumentException( "SsoPropertyDefinition" );
				}
				SetChanged();
			}
		}
		


		public System.Guid IDCombAuthObj 
		{
			get
			{
				this.OnAccess();
				
				return this.m_IDCombAuthObj;
			}
			set
			{
				if (Root().AllowSetterToRefreshMember) { OnAccess(); }
				if (!CanChange(true)) {return;}
				
				// Unlike the object setter, the plain ID is stored with no root or empty check, so
				// Guid.Empty is accepted.
				this.m_IDCombAuthObj = value;
				SetChanged();
			}
		}

		public SsoManualUser CombAuthObj 
		{
			get
			{
				this.OnAccess();
				if( this.m_IDCombAuthObj != Guid.Empty)
				{
					ITreeBase objElement = this.Root().Cache.GetObject(this.m_IDCombAuthObj);
					if(objElement is SsoManualUser)
					{
						return (SsoManualUser) objElement;
					}
					else
					{
						AlnoLix.Tree.SsoManualUsers objects = this.Root().Factory.CreateSsoManualUsers(null,this.IsReadOnly);
						objects.Init(AlnoLix.Tree.DataObjectBase.WC_PREFIX + AlnoLix.Tree.SsoManualUser.Property_ID +"='" +this.m_IDCombAuthObj.ToString().ToUpper() +"'" );
						return objects[this.m_IDCombAuthObj];
					}
				}
				else
				{
					// With no user set, null is returned rather than an exception.
					return null;
				}
				
			}
		}
		
		public string StringValue 
		{
			get
			{
				this.OnAccess();
				// The value is loaded on first read only when neither its own flag nor
				// LazyLoaded() reports it as present.
				if (!this.m_Lazy_StringValue && !LazyLoaded() )
				{
					LoadLazyProperties(true);
				}
				return this.m_StringValue;
			}
			set
			{
				if (Root().AllowSetterToRefreshMember) { OnAccess(); }
				if (!CanChange(true)) {return;}
				
				this.m_StringValue = value;
				// Setting marks the value loaded and changed, so a non-refresh LoadLazy leaves it
				// alone and FreeUnchangedLazyProperties keeps it until the update.
				this.m_Lazy_StringValue = true;
				this.m_Changed_StringValue = true;
				SetChanged();
			}
		}
		public string XmlValue 
		{
			get
			{
				this.OnAccess();
				if (!this.m_Lazy_XmlValue && !LazyLoaded() )
				{
					LoadLazyProperties(true);
				}
				return this.m_XmlValue;
			}
			set
			{
				if (Root().AllowSetterToRefreshMember) { OnAccess(); }
				if (!CanChange(true)) {return;}
				
				this.m_XmlValue = value;
				this.m_Lazy_XmlValue = true;
				this.m_Changed_XmlValue = true;
				SetChanged();
			}
		}
		public byte[] BinaryValue
		{
			get
			{
				this.OnAccess();
				if (!this.m_Lazy_BinaryValue && !LazyLoaded() )
				{
					LoadLazyProperties(true);
				}
				return this.m_BinaryValue;
			}
			set
			{
				if (Root().AllowSetterToRefreshMember) { OnAccess(); }
				if (!CanChange(true)) { return; }
				// The array reference is stored as given, so later changes to the caller's array
				// show up here without SetChanged.
				this.m_BinaryValue = value;
				this.m_Lazy_BinaryValue = true;
				this.m_Changed_BinaryValue = true;
				SetChanged();
			}
		}
		public Stream GetBinaryValueAsBlobStream(
			BlobAccess access)
		{
			// These names go straight to GetBlobStream and differ from the MEMBER_ column names
			// used for rows; this object's ID is the key value.
			string tableName = "oPropValue";
			string columnName = "BVal";
			string idcolumnName = "IDPropValue";
			return base.GetBlobStream(tableName,
											columnName,
											idcolumnName,
											this.m_ID,
											access);
		}

		#endregion

		#region Beziehungen

		#endregion


		#endregion




	}
}

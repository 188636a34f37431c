/*
 * A data object for one property value of a group, keyed by ID. It links a property definition and
 * the owning group by Guid, and carries string, XML and binary values that load lazily.
 * RefreshMember reads only the Guids. Getters call LoadLazyProperties when a value is not in
 * memory, and LoadLazy fills the values from a row. Per-value loaded and changed flags let
 * unchanged values be freed and reloaded later. UpdateMember loads pending values before writing
 * all six columns, and UpdateMemberFinished resets the changed flags. Related objects are looked
 * up in the root cache first, then loaded through a filtered collection.
 */
using System;
using System.IO;
using System.Data;
using System.Collections.Specialized;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Automatically generated class.
	/// </summary>
	public class SsoCustomGroupPropertyValue : DataObjectBase
	{
		internal const String CLASSNAME = "SsoCustomGroupPropertyValue";
		/// <summary>
		/// ObjectType reports this string rather than CLASSNAME, and the matching collection
		/// returns the same string.
		/// </summary>
		internal const String OBJECT_TYPE = "SsoPropertyValue";
		internal const bool OBJECTGROUP_SSO = true;
		internal const String MEMBER_ID = "ID";
		internal const String MEMBER_IDSSOPROPERTYDEFINITION = "IDSsoPropertyDefinition";
		internal const String MEMBER_IDCOMBAUTHOBJ = "IDCombAuthObj";
		internal const String MEMBER_STRINGVALUE = "StringValue";
		internal const String MEMBER_XMLVALUE = "XmlValue";
		internal const String MEMBER_BINARYVALUE = "BinaryValue";
		
		System.Guid m_ID;
		System.Guid m_IDSsoPropertyDefinition;
		System.Guid m_IDCombAuthObj;
		string m_StringValue;
		/// <summary>
		/// In each flag pair, the lazy flag means the value is in memory, whether loaded or set.
		/// The changed flag means it was set locally since the last load or save.
		/// FreeUnchangedLazyProperties and LoadLazy both depend on these pairs.
		/// </summary>
		bool m_Lazy_StringValue =  false;
		bool m_Changed_StringValue =  false;
		string m_XmlValue;
		bool m_Lazy_XmlValue =  false;
		bool m_Changed_XmlValue =  false;
		byte[] m_BinaryValue;
		bool m_Lazy_BinaryValue =  false;
		bool m_Changed_BinaryValue =  false;
		
		public static string Property_ID
		{
			get
			{
				return MEMBER_ID;
			}
		}
		
		public static string Property_IDSsoPropertyDefinition
		{
			get
			{
				return MEMBER_IDSSOPROPERTYDEFINITION;
			}
		}
		
		public static string Property_IDCombAuthObj
		{
			get
			{
				return MEMBER_IDCOMBAUTHOBJ;
			}
		}
		
		public static string Property_StringValue
		{
			get
			{
				return MEMBER_STRINGVALUE;
			}
		}
		
		public static string Property_XmlValue
		{
			get
			{
				return MEMBER_XMLVALUE;
			}
		}
		
		public static string Property_BinaryValue
		{
			get
			{
				return MEMBER_BINARYVALUE;
			}
		}
		
		internal override StringCollection DataMembers()
		{
			return new StringCollection(){MEMBER_ID, MEMBER_IDSSOPROPERTYDEFINITION, MEMBER_IDCOMBAUTHOBJ, MEMBER_STRINGVALUE, MEMBER_XMLVALUE, MEMBER_BINARYVALUE};
		}
		protected internal SsoCustomGroupPropertyValue(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		
		public override System.Guid Identification()
		{
			return m_ID;
		}
		
		internal override void Identification(Guid ID)
		{
			m_ID = ID;
		}
		
		
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}
		
		internal override bool IsSsoMember()
		{
			return true;
		}
		
		
		internal override bool MultipleParentType()
		{
			return (true);
		}
		
		public override string IdentificationName()
		{
			// With no name column, the identification name is always empty.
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
			if (ID != System.Guid.Empty)
			{
			}
		}
		
		protected override bool MakeNameUnique()
		{
			
			return false;
		
		}
		
		protected internal override void Clear()
		{
			// The links and values are reset, while m_ID and the lazy and changed flags keep their
			// current state.
			base.Clear();
			m_IDSsoPropertyDefinition= System.Guid.Empty;
			m_IDCombAuthObj= System.Guid.Empty;
			m_StringValue= null;
			m_XmlValue= null;
			m_BinaryValue= null;
		}
		
		internal override bool SupportLazyLoading()
		{
			return true;
		}
		internal override void RefreshMember(DataRow dr)
		{
			// Only the three Guids come from the row here; the value columns are left to LoadLazy.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[SsoCustomGroupPropertyValue.MEMBER_ID].ToString());

			m_IDSsoPropertyDefinition = AlnoLix.Tools.DWConvertion.ToGuid(dr[SsoCustomGroupPropertyValue.MEMBER_IDSSOPROPERTYDEFINITION].ToString());
			m_IDCombAuthObj = AlnoLix.Tools.DWConvertion.ToGuid(dr[SsoCustomGroupPropertyValue.MEMBER_IDCOMBAUTHOBJ].ToString());
		}
		
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Pending lazy values are loaded first, so each value column gets its current content
			// instead of the null of an unloaded field.
			if (!LazyLoaded())
			{
				LoadLazyProperties(true);
			}

			arr[dt.Columns.IndexOf(SsoCustomGroupPropertyValue.MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(SsoCustomGroupPropertyValue.MEMBER_IDSSOPROPERTYDEFINITION)] = m_IDSsoPropertyDefinition;
			arr[dt.Columns.IndexOf(SsoCustomGroupPropertyValue.MEMBER_IDCOMBAUTHOBJ)] = m_IDCombAuthObj;
			arr[dt.Columns.IndexOf(SsoCustomGroupPropertyValue.MEMBER_STRINGVALUE)] = m_StringValue;

			arr[dt.Columns.IndexOf(SsoCustomGroupPropertyValue.MEMBER_XMLVALUE)] = m_XmlValue;

			arr[dt.Columns.IndexOf(SsoCustomGroupPropertyValue.MEMBER_BINARYVALUE)] = m_BinaryValue;

		}
		
		protected override void UpdateMemberFinished()
		{			
			m_Changed_StringValue = false;
			m_Changed_XmlValue = false;
			m_Changed_BinaryValue = false;

		}
		
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (IsValid)
			{
				// The condition reduces to "not yet in memory or refresh requested". With refresh
				// false, a locally changed value is kept. With refresh true, the value is
				// overwritten from the row and its changed flag is cleared. DBNull becomes null.
				if (!m_Lazy_StringValue || (m_Lazy_StringValue && refresh!=false) )
				{
					if (!(dr[SsoCustomGroupPropertyValue.MEMBER_STRINGVALUE] is System.DBNull))
					{
						m_StringValue = (string)dr[SsoCustomGroupPropertyValue.MEMBER_STRINGVALUE];
					}
					else
					{
						m_StringValue= null;
					}
					m_Lazy_StringValue=true;
					m_Changed_StringValue=false;
				}
					 
				if (!m_Lazy_XmlValue || (m_Lazy_XmlValue && refresh!=false) )
				{
					if (!(dr[SsoCustomGroupPropertyValue.MEMBER_XMLVALUE] is System.DBNull))
					{
						m_XmlValue = (string)dr[SsoCustomGroupPropertyValue.MEMBER_XMLVALUE];
					}
					else
					{
						m_XmlValue= null;
					}
					m_Lazy_XmlValue=true;
					m_Changed_XmlValue=false;
				}
					 
				if (!m_Lazy_BinaryValue || (m_Lazy_BinaryValue && refresh!=false) )
				{
					if (!(dr[SsoCustomGroupPropertyValue.MEMBER_BINARYVALUE] is System.DBNull))
					{
						m_BinaryValue = (byte [])dr[SsoCustomGroupPropertyValue.MEMBER_BINARYVALUE];
					}
					else
					{
						m_BinaryValue= null;
					}
					m_Lazy_BinaryValue=true;
					m_Changed_BinaryValue=false;
				}
					 
			}
		}
		
		
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			// Values that are loaded but unchanged are dropped and marked unloaded, so the next
			// getter reloads them. Changed values stay in memory until saved.
			if (m_Lazy_StringValue && !m_Changed_StringValue)
			{
				m_Lazy_StringValue = false;
				m_StringValue = null;
			}

			if (m_Lazy_XmlValue && !m_Changed_XmlValue)
			{
				m_Lazy_XmlValue = false;
				m_XmlValue = null;
			}

			if (m_Lazy_BinaryValue && !m_Changed_BinaryValue)
			{
				m_Lazy_BinaryValue = false;
				m_BinaryValue = null;
			}

		}

		/// <summary>
		/// Saving happens only for a valid object that is checked out or new. The result is false
		/// only when Update reports failure.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// object itself
			if (IsValid)
			{
				if (IsCheckedout || IsNew)
				{
		    	if (!Update(throwException)) return false;
				}
			}
			return true;
		}
		public System.Guid ID
		{
			get {
				return m_ID;
			}
		}
		
		public SsoCustomGroupPropertyValues Parent
		{
			get {
					OnAccess();
					return (SsoCustomGroupPropertyValues) m_Parent;
			}
		}
		
		public SsoCustomGroupPropertyValueHistories History
		{
			get
			{
				// Each access creates a new history collection through the factory; nothing is
				// cached here.
				return this.Root().Factory.CreateSsoCustomGroupPropertyValueHistories(this.Root(),this);
			}
		}
		
		public System.Guid SsoPropertyDefinitionID
		{
			get {
				return m_IDSsoPropertyDefinition;
			}
			// This internal setter bypasses CanChange and does not mark the object changed.
			internal set {
				m_IDSsoPropertyDefinition = value;
			}
		}
		
		/// <summary>
		/// gets the relation's related object from the Cache or loads it from server
		/// </summary>
		public SsoPropertyDefinition SsoPropertyDefinition
		{
			get {
					OnAccess();
					// An empty link throws EmptyMemberPropertyException. Otherwise the cache is
					// tried first. On a miss, a collection filtered on the upper-cased ID is
					// loaded, and its keyed indexer returns null or throws depending on the root's
					// IndexerThrowsException.
					if (m_IDSsoPropertyDefinition != System.Guid.Empty)
					{
						ITreeBase tb = this.Root().Cache.GetObject(m_IDSsoPropertyDefinition);
						if (tb is SsoPropertyDefinition)
						{
							return (SsoPropertyDefinition)tb;
						}		

						SsoPropertyDefinitions collection = this.Root().Factory.CreateSsoPropertyDefinitions(null, IsReadOnly);
						collection.Init(DataObjectBase.WC_PREFIX + "ID='"+ m_IDSsoPropertyDefinition.ToString().ToUpper() + "'");
						return collection[m_IDSsoPropertyDefinition];
						
					}
					else
					{
						throw new  EmptyMemberPropertyException(ObjectType(), Identification(), "SsoPropertyDefinition");
					}
			}
			set {
					if (this.Root().AllowSetterToRefreshMember) OnAccess();
					// When CanChange is false, nothing is checked or stored. Otherwise a null
					// value or a definition from another root throws before anything is stored.
					if (CanChange(true))
					{
						if (value != null)
						{
							if (this.Root() == value.Root())
							{
								m_IDSsoPropertyDefinition = value.Identification();
							}
							else
							{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
							}
						}
						else
						{
							throw new AlnoLix.Tools.DWCoreEmptyArgumentException("SsoPropertyDefinition");
						}
						SetChanged();
					}
			}
		}
		
		public System.Guid IDCombAuthObj
		{
			get {
					OnAccess();
					return m_IDCombAuthObj;
			}
			set {
					if (this.Root().AllowSetterToRefreshMember) OnAccess();
					if (CanChange(true))
					{
						m_IDCombAuthObj = value;
						SetChanged();
					}
			}
		}
		
		/// <summary>
		/// gets the relation's related object from the Cache or loads it from server
		/// </summary>
		public SsoCustomGroup CombAuthObj
		{
			get {
					// Unlike the definition getter, an empty link yields null, and OnAccess is not
					// called. The link is set through IDCombAuthObj.
					if (m_IDCombAuthObj != System.Guid.Empty)
					{
						ITreeBase tb = this.Root().Cache.GetObject(m_IDCombAuthObj);
						if (tb is SsoCustomGroup)
						{
							return (SsoCustomGroup)tb;
						}		

						SsoCustomGroups collection = this.Root().Factory.CreateSsoCustomGroups(null, IsReadOnly);
						collection.Init(DataObjectBase.WC_PREFIX + "ID='"+ m_IDCombAuthObj.ToString().ToUpper() + "'");
						return collection[m_IDCombAuthObj];
						
					}
					else
					{
						return null;
					}
			}
		}
		
		public string StringValue
		{
			get
			{
				OnAccess();
				// Loading is triggered only when this value is not in memory and the object is not
				// already marked lazy-loaded. A value set through the setter counts as loaded.
				if (!m_Lazy_StringValue)
				{
					if (!LazyLoaded()) LoadLazyProperties(true);
				}
				return m_StringValue;
			}
			set {
					if (this.Root().AllowSetterToRefreshMember) OnAccess();
					if (CanChange(true))
					{
						m_StringValue = value;
						// Setting both flags stops a later LoadLazy without refresh from
						// overwriting the new value. It also keeps FreeUnchangedLazyProperties
						// from dropping it before the save.
						m_Lazy_StringValue=true;
						m_Changed_StringValue=true;
						SetChanged();
					}
			}
		}
												
		public string XmlValue
		{
			get
			{
				OnAccess();
				if (!m_Lazy_XmlValue)
				{
					if (!LazyLoaded()) LoadLazyProperties(true);
				}
				return m_XmlValue;
			}
			set {
					if (this.Root().AllowSetterToRefreshMember) OnAccess();
					if (CanChange(true))
					{
						m_XmlValue = value;
						m_Lazy_XmlValue=true;
						m_Changed_XmlValue=true;
						SetChanged();
					}
			}
		}
												
		public byte[] BinaryValue
		{
			get
			{
				OnAccess();
				if (!m_Lazy_BinaryValue)
				{
					if (!LazyLoaded()) LoadLazyProperties(true);
				}
				return m_BinaryValue;
			}
			set {
					if (this.Root().AllowSetterToRefreshMember) OnAccess();
					if (CanChange(true))
					{
						m_BinaryValue = value;
						m_Lazy_BinaryValue=true;
						m_Changed_BinaryValue=true;
						SetChanged();
					}
			}
		}
		
		public Stream GetBinaryValueAsBlobStream(BlobAccess access)
		{
			string theaderName = "oPropValue";
			string fieldName = "BVal";
			string propName = "IDPropValue";
			// The three strings name the storage location for GetBlobStream, which opens it for
			// this object's ID with the requested access.
			return GetBlobStream(theaderName, fieldName, propName, m_ID, access);
		}

				
		
	} // class
} // namespace

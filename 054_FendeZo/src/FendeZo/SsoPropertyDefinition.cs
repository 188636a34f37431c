/*
 * Represents one user property definition as a COM data object. It holds a name, a description,
 * the Guid of its definition set and the Guid of its data type, read from a row by RefreshMember
 * and written back by UpdateMember. It has no lazy fields or child collections: LoadLazy and
 * RefreshCollections do nothing past their checks, and UpdateWithChildCollections saves only the
 * object. The data type Guid is exposed two ways. SsoPropertyDataTypeEnum maps it to an
 * ESsoPropertyDataType member through each enum field's EnumMetaIdentificationAttribute, found by
 * reflection. SsoPropertyDataType loads the matching object from a freshly filtered collection.
 */
using System;
using System.Data;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Reflection;

[assembly: AssemblyVersion("10.3.1.116")]
namespace FendeZo
{
	/// <summary>
	/// SsoPropertyDefinition
	/// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("5ada194e-fccc-443c-9b93-f45a4cfbd5c4")]
	[ComVisible(true)]
	[Description("User properties definition")]
	public class SsoPropertyDefinition : DataObjectBase
	{
		internal const string OBJECT_TYPE = "SsoPropertyDefinition";
		internal const bool OBJECTGROUP_SSO = true;

		/// <summary>
		/// Column names shared by RefreshMember and UpdateMember.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_IDSSOPROPERTYDEFINITIONSET = 
			"IDSsoPropertyDefinitionSet";
		internal const string MEMBER_IDSSOPROPERTYDATATYPE = 
			"IDSsoPropertyDataType";

		Guid m_ID;
		string m_Name = string.Empty;
		string m_Description;
		Guid m_IDSsoPropertyDefinitionSet;
		Guid m_IDSsoPropertyDataType;

		protected internal SsoPropertyDefinition(DataCollectionBase Parent, 
			bool ReadOnly) : 
				base(Parent, ReadOnly)
		{}

		// base object must implement methods to return basic identification information

		[ComVisible(false)]
		public override Guid Identification()
		{
			return(m_ID);
		}

		internal override void Identification(Guid ID)
		{
			m_ID = ID;
		}

        internal override string IdentificationColumn()
        {
            return (MEMBER_ID);
        }

		internal override bool IsSsoMember()
		{
			return (true);
		}

		internal override bool MultipleParentType()
		{
			return (true);		// no sync for this object
		}

		[ComVisible(false)]
		public override string IdentificationName()
		{
			OnAccess();
			return(m_Name);
		}

        internal override void RefreshMember(DataRow dr)
        {
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());

            // Name is cast without a DBNull check, so a null Name column throws
            // InvalidCastException; only Description maps DBNull to null.
            m_Name = (string)dr[MEMBER_NAME];
            if (dr[MEMBER_DESCRIPTION] is DBNull == false)
                m_Description = (string)dr[MEMBER_DESCRIPTION];
            else
                m_Description = null;

			// The two reference columns have no DBNull branch, so a null column is handled however
			// DWConvertion.ToGuid handles it.
			m_IDSsoPropertyDefinitionSet = 
				AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDSSOPROPERTYDEFINITIONSET].ToString());

			m_IDSsoPropertyDataType = 
				AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDSSOPROPERTYDATATYPE].ToString());
        }

		[ComVisible(false)]
		public override string ObjectType()
		{
			return(OBJECT_TYPE);
		}

		[ComVisible(false)]
		public static string ObjectName()
		{
			return(OBJECT_TYPE);
		}

		// empty hooks for base-class

		protected override void RefreshCollections()
		{
			// With no child collections there is nothing to refresh; an empty ID just returns
			// early, as in SsoPermission.
			if (ID == Guid.Empty.ToString())
				return;
		}

		protected override bool MakeNameUnique()
		{
			return(false);
		}

        protected internal override void Clear()
        {
            base.Clear();
            m_Name = string.Empty;
            m_Description = null;
            m_IDSsoPropertyDefinitionSet = Guid.Empty;
            m_IDSsoPropertyDataType = Guid.Empty;
        }

        protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
        {
            if (!LazyLoaded())
                LoadLazyProperties(true);
            // Unlike SsoPermission's optional reference, both reference Guids are written as they
            // are, Guid.Empty included, never as DBNull.
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
            arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
            arr[dt.Columns.IndexOf(MEMBER_IDSSOPROPERTYDEFINITIONSET)] = m_IDSsoPropertyDefinitionSet;
            arr[dt.Columns.IndexOf(MEMBER_IDSSOPROPERTYDATATYPE)] = m_IDSsoPropertyDataType;
        }

        protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
        {
            //Make sure that the Property IsValid is called to set the m_Valid flag
            // see Base.IsValid
            if (IsValid)
                return;
        }

		/// <summary>
		/// An object that is invalid, or neither checked out nor new, is left alone and reported as
		/// success; only a failed Update returns false.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// update object itself if update is needed
			if (IsValid && (IsCheckedout || IsNew))
			{
				if (!Update(throwException))
					return(false);		// update of parent failed
			}

			return(true);
		}

		// object specific definitions go here

		/// <summary>
		/// read-only ID of the data object
		/// </summary>
		[DispId(50000)]
		[Description("read-only ID of the data object")]
		public string ID
		{
			get
			{
				return(m_ID.ToString());
			}
		}

		/// <summary>
		/// Returns the parent object.
		/// </summary>
		[DispId(50001)]
		[Description("Returns the parent object.")]
		public SsoPropertyDefinitions Parent
		{
			get
			{
				OnAccess();
				return((SsoPropertyDefinitions)m_Parent);
			}
		}

		/// <summary>
		/// return the SsoPropertyDefinitionHistories collection
		/// </summary>
		[DispId(50002)]
		[Description("return the SsoPropertyDefinitionHistories collection")]
		public SsoPropertyDefinitionHistories History
		{
			get
			{
				try
				{
					SsoPropertyDefinitionHistories obj =
						new SsoPropertyDefinitionHistories(Root);
					obj.Init(this);
					return(obj);
				}
				catch(Exception e)
				{
					throw(new COMTreeException(e));
				}
			}
		}
		

		[DispId(110)]
		[Description("Unique name within the property definition set")]
		public string Name
		{
			get
			{
				OnAccess();
				return(m_Name);
			}
			set
			{
				if (CanChange(true))
				{
					m_Name = value;
					SetChanged();
				}
			}
		}
		[DispId(120)]
		[Description("Description of the user property definition")]
		public string Description
		{
			get
			{
				OnAccess();
				return(m_Description);
			}
			set
			{
				if (CanChange(true))
				{
					m_Description = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Internal Guid form of the set reference, changed through the same CanChange and
		/// SetChanged path as the public setters.
		/// </summary>
		[DispId(130)]
		[Description("Referenced ID of the user property definition set")]
		internal Guid IDSsoPropertyDefinitionSet
		{
			get
			{
				OnAccess();
				return(m_IDSsoPropertyDefinitionSet);
			}
			set
			{
				if (CanChange(true))
				{
					m_IDSsoPropertyDefinitionSet = value;
					SetChanged();
				}
			}
		}

        /// <summary>
        /// Get set the type by using a predefined enumeration. 
        /// If new type object is not defined as an enum, .Unknown will be return. 
        /// </summary>
		[DispId(141)]
		[Description("Get set the type by using a predefined enumeration. If new type object is not defined as an enum, .Unknown will be return.")]
		public ESsoPropertyDataType SsoPropertyDataTypeEnum
        {
            get
            {
                // Checks every public static field of the enum, which are its named members, and
                // compares the upper-cased stored Guid string with each
                // EnumMetaIdentificationAttribute ID. The first match wins, so an attribute ID
                // written in lower case or without hyphens never matches, and no match at all
                // yields Unknown.
                Type type = typeof(ESsoPropertyDataType);
                FieldInfo[] fieldInfos = type.GetFields(BindingFlags.Static | BindingFlags.Public);
                foreach (FieldInfo fieldInfo in fieldInfos)
                {
                    object[] attrs = fieldInfo.GetCustomAttributes(false);
                    for (int i = 0; i < attrs.Length; i++)
                    {
                        // Exact type comparison, so a subclass of the attribute is not recognised.
                        if (attrs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                        {
                            if (m_IDSsoPropertyDataType.ToString().ToUpper() ==
                                ((EnumMetaIdentificationAttribute)attrs[i]).ID)
                            {
                                // For a static field GetValue ignores its argument, so passing
                                // fieldInfo still yields the enum member.
                                return ((ESsoPropertyDataType)fieldInfo.GetValue(fieldInfo));
                            }
                        }
                    }
                }
				return (ESsoPropertyDataType.Unknown);
            }
            set
            {
                Type type = value.GetType();

                // An undefined value such as (ESsoPropertyDataType)99 has the name "99", so
                // GetField returns null and nothing changes; a member without the attribute also
                // leaves the stored Guid as it is.
                FieldInfo fieldInfo = type.GetField(value.ToString(),
                     BindingFlags.Static | BindingFlags.Public);
                if (fieldInfo != null && CanChange(true))
                {
                    object[] attrs = fieldInfo.GetCustomAttributes(false);
                    for (int i = 0; i < attrs.Length; i++)
                    {
                        // Like the other setters, this one calls CanChange before it marks
                        // the object changed.
                        if (attrs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                        {
                            // The attribute ID must parse as a Guid; otherwise the constructor
                            // throws, and this setter has no try block to wrap it.
                            m_IDSsoPropertyDataType = new Guid(((EnumMetaIdentificationAttribute)attrs[i]).ID);
                            SetChanged();
                        }
                    }
                }
            }
        }

		[DispId(140)]
		[Description("")]
		public SsoPropertyDataType SsoPropertyDataType
		{
			get
			{
				try
				{
					// An unset data type is reported as EmptyMemberPropertyException, which the
					// catch below wraps like every other failure.
					if (m_IDSsoPropertyDataType == Guid.Empty)
						throw new EmptyMemberPropertyException(ObjectType(),
							Identification(), "SsoPropertyDataType");

					// Each read builds a new parentless collection filtered on the upper-cased ID
					// and looks the item up by Guid; nothing is cached between reads.
					SsoPropertyDataTypes coll = Root.Factory.
						CreateSsoPropertyDataTypes(null, IsReadOnly);
					string filter = WC_PREFIX + "ID='" + 
						(m_IDSsoPropertyDataType.ToString().ToUpper()) + "'";
					coll.Init(filter);
					return(coll.ItemByGuid(m_IDSsoPropertyDataType));
				}
				catch(Exception e)
				{
					throw(new COMTreeException(e));
				}
			}
			set
			{
				try
				{
					if (CanChange(true))
					{
						// check for NULL
						if (value == null)
						{
							// A null value is rejected rather than clearing the reference.
							throw(new AlnoLix.Tools.DWCoreEmptyArgumentException("SsoPropertyDataType"));
						}
						else
						{
							// ensure that the object roots are the same !

							if (Root == value.Root)
							{
								// Only an object with the same Root is accepted; otherwise both
								// CosID values go into InconsistentMemberPropertyException, and
								// SetChanged runs only when neither check threw.
								m_IDSsoPropertyDataType = value.Identification();
							}
							else
							{
								throw(new InconsistentMemberPropertyException(
									InconsistentMemberPropertyException.Property.Root,
									ObjectType(), Root.CosID, value.Root.CosID));
							}
						}

						// set update flag
						SetChanged();
					}
				}
				catch(Exception e)
				{
					// catch all exceptions and put them as inner
					// exception into outer Exception
					throw(new COMTreeException(e));		// rethrow
				}
			}
		}
	}
}

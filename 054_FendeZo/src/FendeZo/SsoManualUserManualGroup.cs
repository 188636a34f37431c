// Written in the shape of SsoCustomUserManualGroup, its sibling of the same family.
using System;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;
using AlnoLix.Tools;

namespace FendeZo
{
    public class SsoManualUserManualGroup : DataObjectBase
    {
        internal const String OBJECT_TYPE = "SsoManualUserManualGroup";
		internal const bool OBJECTGROUP_SSO = true;
		internal const String MEMBER_ID = "ID";
		internal const String MEMBER_IDCUSTOMUSER = "IDManualUser";
		internal const String MEMBER_IDMANUALGROUP = "IDManualGroup";
		
		private System.Guid m_ID;
		private System.Guid m_IDManualUser;
		private System.Guid m_IDManualGroup;
		

		#region "ctor and destroy"
		protected internal SsoManualUserManualGroup(DataCollectionBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}
		#endregion
	
		#region "Abstract Property Overrides"
		
		[ComVisibleAttribute(false)]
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
			return OBJECTGROUP_SSO; 
        }

        internal override bool MultipleParentType()
        {
            return true;
        }

		[ComVisibleAttribute(false)]
		public override string IdentificationName()
		{
			return string.Empty;
		}
		#endregion "Abstract Property Overrides"
		
		#region "Public Methods"
		[ComVisibleAttribute(false)]
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		[ComVisibleAttribute(false)]
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}
		#endregion "Public Methods"
		
		#region "Abstract Method Overrrides"
		protected override void RefreshCollections()
		{
			// This has no effect; the mapping owns no child collections to reload.
			if (ID == System.Guid.Empty.ToString())
			{
			}
		}
		
		protected override bool MakeNameUnique()
		{
			return false;
		}
	
		protected internal override void Clear()
		{
			// m_ID is left untouched so the object keeps its identity after clearing; only the two
			// references are reset to Guid.Empty.
			base.Clear();
			
			m_IDManualUser = System.Guid.Empty;
			m_IDManualGroup = System.Guid.Empty;
		}

        internal override void RefreshMember(DataRow dr)
        {
            // Each column goes through ToString before conversion, so a DBNull value comes in as
            // an empty string.
            m_ID = DWConvertion.ToGuid(dr[SsoManualUserManualGroup.MEMBER_ID].ToString());
			m_IDManualUser = DWConvertion.ToGuid(dr[SsoManualUserManualGroup.MEMBER_IDCUSTOMUSER].ToString());
			m_IDManualGroup = DWConvertion.ToGuid(dr[SsoManualUserManualGroup.MEMBER_IDMANUALGROUP].ToString());
        }

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Lazy properties are loaded before the row array is filled, so the values written
			// come from a complete object.
			if (!LazyLoaded()) LoadLazyProperties(true);
			arr[dt.Columns.IndexOf(SsoManualUserManualGroup.MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(SsoManualUserManualGroup.MEMBER_IDCUSTOMUSER)] = m_IDManualUser;
			arr[dt.Columns.IndexOf(SsoManualUserManualGroup.MEMBER_IDMANUALGROUP)] = m_IDManualGroup;
		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (IsValid)
			{
			}
		}

        // respect checkout and newness; only update if these criteria are fulfilled.
        // situations when the object was new or deleted and then really saved to the db
        // are handled there!
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            // Only objects that are checked out or new are written; anything else returns true
            // without touching the database.
            if (IsValid &&
              (IsCheckedout || IsNew))
            {
                if (!Update(throwException))
                    return false;
             
            }
            return true;
        }

		#endregion "Abstract Method Overrrides"

		#region "Public Properties"
		[ComVisible(true)]
        [Description("read-only ID of the data object")]
		[DispId(50000)]
		public string ID
		{
			get { return m_ID.ToString(); }
		}


		[ComVisible(true)]
		[Description("Returns the parent object.")]
		[DispId(50001)]
		public SsoManualUserManualGroups Parent
		{
			get
			{
				OnAccess();
				return (SsoManualUserManualGroups)m_Parent;
			}
		}

		[ComVisible(true)]
		[Description("return the SsoManualUserManualGroupHistories collection")]
		[DispId(50002)]
		public SsoManualUserManualGroupHistories History
		{
			get
			{
				try
				{
					// A new history collection is built on every access, so each read queries the
					// stored versions again.
					SsoManualUserManualGroupHistories phs = new SsoManualUserManualGroupHistories(this.Root);
					phs.Init(this);
					return phs;
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		
		[ComVisible(true)]
        [Description("Referenced ID of the windows user")]
        [DispId(110)]
		public SsoManualUser SsoManualUser
		{
			get
			{
				try
				{
				      // An empty reference throws rather than returning null, so a COM caller can
				      // tell an unset link from a lookup failure.
				      if(m_IDManualUser != Guid.Empty)
				      {
				   	    SsoManualUsers refValues;
				      	refValues = this.Root.Factory.CreateSsoManualUsers(null, this.IsReadOnly);
				   	    // The filter compares against the upper-case GUID text, so the collection
				   	    // loads only the single referenced row before ItemByGuid reads it.
				   	    refValues.Init(DataObjectBase.WC_PREFIX + MEMBER_ID + "='" + m_IDManualUser.ToString().ToUpper() + "'");
				      	return refValues.ItemByGuid(m_IDManualUser);
				      }
				      else
				      {
				   	    throw new EmptyMemberPropertyException(this.ObjectType(),	this.Identification(), "SsoManualUser");				      
				      }
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
			set
			{
				try
				{
					// When CanChange returns false the assignment is silently skipped and
					// SetChanged is never called.
					if (CanChange(true))
					{
						if (value != null)
						{
							// Only objects from the same Root may be linked; a reference from
							// another repository connection throws.
							if (this.Root == value.Root)
							{
					   			m_IDManualUser = value.Identification();
							}
							else
							{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
									ObjectType(), Root.CosID, value.Root.CosID);						
							}
						}
						else
						{
							throw new DWCoreEmptyArgumentException("SsoManualUser");
						}
						SetChanged();
					}
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		[ComVisible(true)]
        [DispId(120)]
        [Description("Referenced ID of the manual group")]
		public SsoManualGroup SsoManualGroup
		{
			get
			{
				try
				{
				      // As with SsoManualUser, an unset manual group throws instead of returning
				      // null.
				      if(m_IDManualGroup != Guid.Empty)
				      {
				   	    SsoManualGroups refValues;
				      	refValues = this.Root.Factory.CreateSsoManualGroups(null, this.IsReadOnly);
				   	    refValues.Init(DataObjectBase.WC_PREFIX + MEMBER_ID + "='" + m_IDManualGroup.ToString().ToUpper() + "'");
				      	return refValues.ItemByGuid(m_IDManualGroup);
				      }
				      else
				      {
				   	    throw new EmptyMemberPropertyException(this.ObjectType(),	this.Identification(), "SsoManualGroup");				      
				      }
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
			set
			{
				try
				{
					if (CanChange(true))
					{
						if (value != null)
						{
							if (this.Root == value.Root)
							{
					   			// Only the ID of the value is stored; the object itself is not
					   			// kept.
					   			m_IDManualGroup = value.Identification();
							}
							else
							{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
									ObjectType(), Root.CosID, value.Root.CosID);						
							}
						}
						else
						{
							throw new DWCoreEmptyArgumentException("SsoManualGroup");
						}
						SetChanged();
					}
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion "Public Properties"		
    }
}

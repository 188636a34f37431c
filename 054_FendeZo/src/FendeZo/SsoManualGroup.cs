/*
 * Represents one manually maintained Sso group row with a name, an optional description, an
 * optional parent group, a disabled flag and an XML validity string. RefreshMember copies a
 * DataRow into the fields, and UpdateMember writes them back into a row array; a missing parent is
 * mapped between DBNull and Guid.Empty. Six child collections, including this group's own
 * sub-groups, are built on first access through Root.Factory with a filter on this group's ID.
 * RefreshCollections refreshes them together and Clear drops them. ValidityObject converts the
 * validity string to and from a ValidityDate.
 */
using System;

using AlnoLix.Tools;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Data;
using ServerLib40;
using System.Xml;

namespace FendeZo
{
	[ComVisible(true), GuidAttribute("1e9d16ad-f250-4c1c-9c61-de5fb085d83d"), ClassInterface(ClassInterfaceType.AutoDual)]
	[Description("Manual group ")]
	public class SsoManualGroup : DataObjectBase
	{		   
	   internal new const string  OBJECT_TYPE = "SsoManualGroup";
	   /// <summary>
	   /// True places this type in the Sso group; IsSsoMember reports this value.
	   /// </summary>
	   internal new const Boolean OBJECTGROUP_SSO = true;

	   internal const string MEMBER_ID = "ID";
	   internal const string MEMBER_NAME = "Name";
	   internal const string MEMBER_DESCRIPTION = "Description";
	   internal const string MEMBER_IDPARENTMANUALGROUP = "IDParentManualGroup";
	   internal const string MEMBER_ACCOUNTDISABLED = "AccountDisabled";
	   internal const string MEMBER_VALIDITY = "Validity";


		 private System.Guid m_ID;
		 private string m_Name = String.Empty;
		 private string m_Description = null;
		 /// <summary>
		 /// Guid.Empty stands for no parent group and is stored as DBNull.
		 /// </summary>
		 private System.Guid m_IDParentManualGroup = System.Guid.Empty;
		 /// <summary>
		 /// Defaults to false for a new or cleared object.
		 /// </summary>
		 private Boolean m_AccountDisabled = false;
		 /// <summary>
		 /// Raw XML text behind ValidityObject; null when the column is DBNull.
		 /// </summary>
		 private string m_Validity = null;
 
// Collections   
		 private SsoManualGroups m_SsoManualGroups = null;  
		 private SsoCustomGroupManualGroups m_SsoCustomGroupManualGroups = null;  
		 private SsoCustomUserManualGroups m_SsoCustomUserManualGroups = null; 
		 private SsoManualUserManualGroups m_SsoManualUserManualGroups = null;  
		 /// <summary>
		 /// Filtered on IDCombAuthObj rather than IDManualGroup, like the property values below.
		 /// </summary>
		 private SsoManualGroupRoles m_SsoManualGroupRoles = null;  
		 private SsoManualGroupPropertyValues m_SsoManualGroupPropertyValues = null;
// End Collections




		protected internal SsoManualGroup(DataCollectionBase Parent, Boolean ReadOnly) : 
				 base(Parent , ReadOnly )
		{
		}

		[ComVisible(false)]
		public override Guid Identification()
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

		[ComVisible(false)]
		public override string IdentificationName()
		{
		  OnAccess();
		  return m_Name;
		}

		[ComVisible(false)]
		public override string  ObjectType()
		{
		   return OBJECT_TYPE;
		}

		[ComVisible(false)]
		public static  string  ObjectName()
		{
		   return OBJECT_TYPE;
		}

    protected override void RefreshCollections()
    {
      // An object whose ID is Guid.Empty gets no refresh; its collection getters never build
      // anything for that ID either.
      if (ID == Guid.Empty.ToString())
        return;

            // Only collections that were already built are refreshed; unbuilt ones stay null until
            // accessed.
            if (m_SsoManualGroups != null)
            m_SsoManualGroups.ForceRefresh();
        
    
            if (m_SsoCustomGroupManualGroups != null)
            m_SsoCustomGroupManualGroups.ForceRefresh();
        
    
            if (m_SsoCustomUserManualGroups != null)
            m_SsoCustomUserManualGroups.ForceRefresh();
        
    
            if (m_SsoManualUserManualGroups != null)
            m_SsoManualUserManualGroups.ForceRefresh();
        
    
            if (m_SsoManualGroupRoles != null)
            m_SsoManualGroupRoles.ForceRefresh();
        
    
            if (m_SsoManualGroupPropertyValues != null)
            m_SsoManualGroupPropertyValues.ForceRefresh();
        
    }
    
		 protected override bool MakeNameUnique()
		 {
			  return false;
		 }

		protected internal override void Clear()
		{
			base.Clear();
						m_Name = String.Empty;
						m_Description = null;
						// Reset to Guid.Empty so a cleared group has no parent.
						m_IDParentManualGroup = System.Guid.Empty;
						m_AccountDisabled = false;
						m_Validity = null;
						// Dropping the collections makes the next access build them again for the
						// current ID.
						m_SsoManualGroups = null; 
						m_SsoCustomGroupManualGroups = null; 
						m_SsoCustomUserManualGroups = null; 
						m_SsoManualUserManualGroups = null; 
						m_SsoManualGroupRoles = null; 
						m_SsoManualGroupPropertyValues = null; 

		}

		internal override void RefreshMember(DataRow dr)
		{
           m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());

           // Name is cast without a DBNull check, so every row must hold a string in this column.
           m_Name = (string)dr[MEMBER_NAME];
           
	           if (! (dr[MEMBER_DESCRIPTION] is System.DBNull))
		         m_Description = (string)dr[MEMBER_DESCRIPTION];
		          else  
		         m_Description = null;
		         
	           // DBNull becomes Guid.Empty, the value UpdateMember turns back into DBNull, so a
	           // group without a parent round-trips unchanged.
	           if (! (dr[MEMBER_IDPARENTMANUALGROUP] is System.DBNull))
		         m_IDParentManualGroup = DWConvertion.ToGuid(dr[MEMBER_IDPARENTMANUALGROUP].ToString());
		        else
		         m_IDParentManualGroup = System.Guid.Empty;
		         
		        m_AccountDisabled = DWConvertion.ToBoolean(dr[MEMBER_ACCOUNTDISABLED]);
		        
	           // DBNull in Validity becomes null, and ValidityObject then passes that null to
	           // Deserialize.
	           if (! (dr[MEMBER_VALIDITY] is System.DBNull))
		         m_Validity = (string)dr[MEMBER_VALIDITY];
		          else  
		         m_Validity = null;
		         

		}

		protected override void UpdateMember(DataTable dt , ref object[] arr)
		{
          // Lazy properties load first so the row gets complete values; this type's LoadLazy adds
          // none.
          if (!LazyLoaded()) LoadLazyProperties(true);
					// Each slot is found by column name; a column the table lacks gives index -1
					// and the assignment throws.
					arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;    
					arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;    
					arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;    
				// Guid.Empty is written as DBNull, so the parent column stays empty instead of
				// holding an all-zero ID.
				if (m_IDParentManualGroup == System.Guid.Empty)
					arr[dt.Columns.IndexOf(MEMBER_IDPARENTMANUALGROUP)] = System.DBNull.Value;    
				else
					arr[dt.Columns.IndexOf(MEMBER_IDPARENTMANUALGROUP)] = m_IDParentManualGroup;    
					arr[dt.Columns.IndexOf(MEMBER_ACCOUNTDISABLED)] = m_AccountDisabled;    
					// The validity string is written as it is, null included.
					arr[dt.Columns.IndexOf(MEMBER_VALIDITY)] = m_Validity;    

		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
		 if(!IsValid)     return;

		}

                  internal override Boolean UpdateWithChildCollections(Boolean recursive , bool throwException)
                  {
                    if (IsValid)
                    { 
                       // The group itself is written first, and only when it is new or checked
                       // out; a failed Update returns false before any child is saved.
                       if (IsCheckedout || IsNew)
                           if (!this.Update(throwException)) return false; 
                             
														// Property values and roles are saved whenever they
														// were built, even when recursive is false; the
														// three link collections and the sub-groups need
														// recursive. Any false result stops the remaining
														// saves.
														if (m_SsoManualGroupPropertyValues != null)
                                                   if (!m_SsoManualGroupPropertyValues.UpdateChilds(recursive, throwException)) return false;
                                                 
														if (recursive && m_SsoCustomGroupManualGroups != null)
                                                   if (!m_SsoCustomGroupManualGroups.UpdateChilds(recursive, throwException)) return false;
                                                  
														if (recursive && m_SsoCustomUserManualGroups != null)
                                                   if (!m_SsoCustomUserManualGroups.UpdateChilds(recursive, throwException)) return false;
                                                 
														if (m_SsoManualGroupRoles != null)
                                                   if (!m_SsoManualGroupRoles.UpdateChilds(recursive, throwException)) return false;
                                                 
														if (recursive && m_SsoManualUserManualGroups != null)
                                                   if (!m_SsoManualUserManualGroups.UpdateChilds(recursive, throwException)) return false;
                                                  
														// Sub-groups are saved last, after all of this
														// group's link collections.
														if (recursive && m_SsoManualGroups != null)
                                                   if (!m_SsoManualGroups.UpdateChilds(recursive, throwException)) return false;
                                                 

                    }  
                    return true;
                  }

	  [Description("read-only ID of the data object")]
	  [DispId(50000)]
		public string ID
		{
		  get
			{ 
			  return m_ID.ToString();
			}
		}
		  
      public SsoManualGroups Parent
      {
         [Description("Returns the parent object.")]
         [DispId(50001)]
				 get
				 {
						OnAccess();
						return (SsoManualGroups) m_Parent;
				 }
      }
				  
			
      public SsoManualGroupHistories History
      {
          [DispId(50002)]
					[Description("return the SsoManualGroupHistories collection")]
          get  
					{
							try
							{
								// A new history collection is built on every read, so nothing is
								// cached between calls; any exception is rethrown wrapped in
								// COMTreeException.
								SsoManualGroupHistories col = new SsoManualGroupHistories(this.Root);
								col.Init(this);
								return col;
							}
							catch(System.Exception ex)
							{
								throw new COMTreeException(ex);
							}
					}
       }
			       
      /// <summary>
      /// Unique Name of the manual group 
      /// </summary>
      [Description("Unique Name of the manual group ")]
      [DispId(110)]
				 public string Name
				 {
					 get
					 {
							OnAccess();
							return m_Name;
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
				  
				  /// <summary>
				  /// Description of the manual group
				  /// </summary>
          [Description("Description of the manual group")]
          [DispId(120)]
				 public string Description
				 {
					 get
					 {
							OnAccess();
							return m_Description;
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
      /// Internal, so only code in this assembly reads or sets the parent link; Guid.Empty means
      /// the group has no parent.
      /// </summary>
      internal Guid IDParentManualGroup
      {
         [Description("Referenced ID of  the parent group if available, otherwise not set")]
         [DispId(130)]
				 get
				 {
						OnAccess();
						return m_IDParentManualGroup;
				 }
                 
				 set
				 {
						// Assigning Guid.Empty removes the parent link, because UpdateMember then
						// writes DBNull for it.
						if (CanChange(true))
						{
							 m_IDParentManualGroup = value;
							 SetChanged();
						}
				 }
				  
      }
				  
				  /// <summary>
				  /// If set to true, the account is disabled.
				  /// </summary>
          [Description("If set to true, the account is disabled.")]
          [DispId(140)]
				 public Boolean AccountDisabled
				 {
					 get
					 {
							OnAccess();
							return m_AccountDisabled;
					}
					set
					{
						if (CanChange(true))
						{
							 // Setting the flag only changes the field and marks the object
							 // changed; it reaches a row when UpdateMember next copies the fields.
							 m_AccountDisabled = value;
							 SetChanged();
						}
					}
				 }
				  
      /// <summary>
      /// Gives plain string access to the XML; ValidityObject is the typed view of the same field.
      /// </summary>
      public string Validity
      {
				  /// <summary>
				  /// Contains Xml structure defining the validity of the object, otherwise null.
				  /// </summary>
            [Description("Contains Xml structure defining the validity of the object, otherwise null.")]
            [DispId(150)]
         get
				 {
						OnAccess();
						// Returns the stored XML text, or null when the column was DBNull.
						return m_Validity;
				 }

				 set
				 {
						if (CanChange(true))
						{
							 m_Validity = value;
							 SetChanged();
						}
				 }
				  
      }

									 
												public SsoManualGroups SsoManualGroups
												{
													[DispId(130)]
													[Description("Returns the main SsoManualGroups collection.")]
													get
													{
														try
														{
														// The collection is built once, and only for an
														// object with a non-empty ID; for Guid.Empty the
														// property returns null.
														if (this.m_SsoManualGroups == null && this.Identification() != System.Guid.Empty)
														{
															m_SsoManualGroups = Root.Factory.CreateSsoManualGroups(this, IsReadOnly);
															// The filter matches IDParentManualGroup against
															// this ID in upper case, so the collection holds the
															// direct sub-groups; for example, an ID of
															// a1b2c3d4-... gives
															// IDParentManualGroup='A1B2C3D4-...'.
															m_SsoManualGroups.Init(DataObjectBase.WC_PREFIX + "IDParentManualGroup='" + this.Identification().ToString().ToUpper() + "'");
														}
														// Null when the ID is Guid.Empty, so callers must
														// check the result before using it.
														return m_SsoManualGroups;
														}
														catch(System.Exception ex)
														{
															// Any failure while building or initializing the
															// collection is rethrown wrapped in
															// COMTreeException.
															throw new COMTreeException(ex);
														}
													}
												}
       
												public SsoCustomGroupManualGroups SsoCustomGroupManualGroups
												{
													[Description("Returns the main SsoCustomGroupManualGroups collection.")]
													[DispId(113000)]
													get
													{
														try
														{
														if (this.m_SsoCustomGroupManualGroups == null && this.Identification() != System.Guid.Empty)
														{
															m_SsoCustomGroupManualGroups = Root.Factory.CreateSsoCustomGroupManualGroups(this, IsReadOnly);
															// Link rows are matched on IDManualGroup with this
															// group's upper-case ID, the same column the other
															// two link collections use.
															m_SsoCustomGroupManualGroups.Init(DataObjectBase.WC_PREFIX + "IDManualGroup='" + this.Identification().ToString().ToUpper() + "'");
														}
														return m_SsoCustomGroupManualGroups;
														}
														catch(System.Exception ex)
														{
															throw new COMTreeException(ex);
														}
													}
												}
       
												public SsoCustomUserManualGroups SsoCustomUserManualGroups
												{
													[DispId(113200)]
													[Description("Returns the main SsoCustomUserManualGroups collection.")]
													get
													{
														try
														{
														if (this.m_SsoCustomUserManualGroups == null && this.Identification() != System.Guid.Empty)
														{
															m_SsoCustomUserManualGroups = Root.Factory.CreateSsoCustomUserManualGroups(this, IsReadOnly);
															m_SsoCustomUserManualGroups.Init(DataObjectBase.WC_PREFIX + "IDManualGroup='" + this.Identification().ToString().ToUpper() + "'");
														}
														return m_SsoCustomUserManualGroups;
														}
														catch(System.Exception ex)
														{
															throw new COMTreeException(ex);
														}
													}
												}
       
												public SsoManualUserManualGroups SsoManualUserManualGroups
												{
													[Description("Returns the main SsoManualUserManualGroups collection.")]
													[DispId(113500)]
													get
													{
														try
														{
														if (this.m_SsoManualUserManualGroups == null && this.Identification() != System.Guid.Empty)
														{
															m_SsoManualUserManualGroups = Root.Factory.CreateSsoManualUserManualGroups(this, IsReadOnly);
															// Uses the same IDManualGroup filter; manual-user
															// links are built like the custom-user ones above.
															m_SsoManualUserManualGroups.Init(DataObjectBase.WC_PREFIX + "IDManualGroup='" + this.Identification().ToString().ToUpper() + "'");
														}
														return m_SsoManualUserManualGroups;
														}
														catch(System.Exception ex)
														{
															throw new COMTreeException(ex);
														}
													}
												}
       
												public SsoManualGroupRoles SsoManualGroupRoles
												{
													[Description("Returns the main SsoManualGroupRoles collection.")]
													[DispId(114300)]
													get
													{
														try
														{
														if (this.m_SsoManualGroupRoles == null && this.Identification() != System.Guid.Empty)
														{
															m_SsoManualGroupRoles = Root.Factory.CreateSsoManualGroupRoles(this, IsReadOnly);
															// Roles use the IDCombAuthObj column instead,
															// matched against this group's upper-case ID.
															m_SsoManualGroupRoles.Init(DataObjectBase.WC_PREFIX + "IDCombAuthObj='" + this.Identification().ToString().ToUpper() + "'");
														}
														return m_SsoManualGroupRoles;
														}
														catch(System.Exception ex)
														{
															throw new COMTreeException(ex);
														}
													}
												}
       
												public SsoManualGroupPropertyValues SsoManualGroupPropertyValues
												{
													[Description("Returns the main SsoManualGroupPropertyValues collection.")]
													[DispId(114000)]
													get
													{
														try
														{
														if (this.m_SsoManualGroupPropertyValues == null && this.Identification() != System.Guid.Empty)
														{
															m_SsoManualGroupPropertyValues = Root.Factory.CreateSsoManualGroupPropertyValues(this, IsReadOnly);
															// Property values share the IDCombAuthObj filter
															// with roles, and both are saved by
															// UpdateWithChildCollections even without recursive.
															m_SsoManualGroupPropertyValues.Init(DataObjectBase.WC_PREFIX + "IDCombAuthObj='" + this.Identification().ToString().ToUpper() + "'");
														}
														return m_SsoManualGroupPropertyValues;
														}
														catch(System.Exception ex)
														{
															throw new COMTreeException(ex);
														}
													}
												}
				  /// <summary>
				  /// Get or set the validity object defineing the valid datetime range of the group
				  /// </summary>
          [Description("Get or set the validity object defineing the valid datetime range of the group")]
          [DispId(50010)]
			public ValidityDate ValidityObject
			{
				get
				{
					OnAccess();
          // A new ValidityDate is built from the stored string on every read, so changing the
          // returned object leaves the group unchanged until the object is assigned back.
          ValidityDate obj = new ValidityDate();
          // m_Validity may be null when the column was DBNull; Deserialize receives that null as
          // it is.
          obj.Deserialize(m_Validity);
					return obj;
				}
				set
				{
						if (CanChange(true))
						{
							 // The object is turned into a string at once, so later changes to it
							 // are not seen; assigning null throws NullReferenceException here
							 // when CanChange allows the change.
							 m_Validity = value.Serialize();
							 SetChanged();
						}
				}
			}
	}

} //end of root namespace declaration

/*
 * Maps one permission type row to an object with an ID, a name, an optional description and an
 * integer enum value. RefreshMember copies a DataRow into the private fields, the properties read
 * and change those fields, and UpdateMember writes them back into a row array laid out by column
 * name. Setters only store a value when CanChange(true) allows it, and then mark the object
 * changed with SetChanged. Saving goes through UpdateWithChildCollections, which writes the row
 * only for new or checked-out objects; this type owns no child collections.
 */
using System;

using AlnoLix.Tools;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Data;
using ServerLib40;

namespace FendeZo
{
	[ComVisible(true), GuidAttribute("6657e448-8bd1-4b91-8608-8a083e702b8d"), ClassInterface(ClassInterfaceType.AutoDual)]
	[Description("Predefined type of a permission, e.g. RepositoryPermission, ProjectPermission, ModelPermission ")]
	public class PermissionType : DataObjectBase
	{		   
	   /// <summary>
	   /// Object type name returned by both ObjectType and ObjectName; the new modifier hides the
	   /// base constant of the same name.
	   /// </summary>
	   internal new const string  OBJECT_TYPE = "PermissionType";
	   /// <summary>
	   /// False keeps this type out of the Sso group; IsSsoMember returns this value.
	   /// </summary>
	   internal new const Boolean OBJECTGROUP_SSO = false;

	   internal const string MEMBER_ID = "ID";
	   internal const string MEMBER_NAME = "Name";
	   internal const string MEMBER_DESCRIPTION = "Description";
	   internal const string MEMBER_ENUM = "Enum";


		 private System.Guid m_ID;
		 private string m_Name = String.Empty;
		 private string m_Description = null;
		 private int m_Enum = 0;

		protected internal PermissionType(DataCollectionBase Parent, Boolean ReadOnly) : 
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
      // An object whose ID is Guid.Empty has the all-zero string form and matches this check; the
      // type has no collections to refresh either way.
      if (ID == Guid.Empty.ToString())
        return;

        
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
						m_Enum = 0;

		}

		internal override void RefreshMember(DataRow dr)
		{
           m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());

           // Name is cast without a DBNull check, so every row must hold a string in this column.
           m_Name = (string)dr[MEMBER_NAME];
           
	           // DBNull in the Description column becomes a null field, and the Description
	           // property then returns null.
	           if (! (dr[MEMBER_DESCRIPTION] is System.DBNull))
		         m_Description = (string)dr[MEMBER_DESCRIPTION];
		          else  
		         m_Description = null;
		         
		        // Convert.ToInt32 accepts any numeric column type; a stored value beyond the Int32
		        // range throws OverflowException.
		        m_Enum = Convert.ToInt32(dr[MEMBER_ENUM]);
		        

		}

		protected override void UpdateMember(DataTable dt , ref object[] arr)
		{
          // Lazy properties are loaded first so the row is built from complete values; this type's
          // LoadLazy adds none.
          if (!LazyLoaded()) LoadLazyProperties(true);
					// Each slot is found by column name, so the array follows the table's schema;
					// a column the table lacks gives index -1 and the assignment throws.
					arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;    
					arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;    
					arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;    
					arr[dt.Columns.IndexOf(MEMBER_ENUM)] = m_Enum;    

		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
		 if(!IsValid)     return;

		}

                  internal override Boolean UpdateWithChildCollections(Boolean recursive , bool throwException)
                  {
                    // An invalid object is skipped and still reports success.
                    if (IsValid)
                    { 
                       // Only new or checked-out objects are written; a failed Update makes the
                       // method return false at once.
                       if (IsCheckedout || IsNew)
                           if (!this.Update(throwException)) return false; 
                             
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
		  
      public PermissionTypes Parent
      {
         [Description("Returns the parent object.")]
         [DispId(50001)]
				 get
				 {
						OnAccess();
						return (PermissionTypes) m_Parent;
				 }
      }
				  
			
				  /// <summary>
				  /// Unique name of the permission type
				  /// </summary>
          [Description("Unique name of the permission type")]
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
				  /// Description of the permission 
				  /// </summary>
          [Description("Description of the permission ")]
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
				  /// Unique numerical number, used as an enum value
				  /// </summary>
          [Description("Unique numerical number, used as an enum value")]
          [DispId(130)]
				 public int Enum
				 {
					 get
					 {
							OnAccess();
							return m_Enum;
					}
					set
					{
						if (CanChange(true))
						{
							 m_Enum = value;
							 SetChanged();
						}
					}
				 }
				  
	}

} //end of root namespace declaration

/*
 * Represents one repository-wide role row with an ID, a name and an optional description, plus two
 * child collections reached through it: its authorization-object links and its permissions. Field
 * values come in through RefreshMember from a DataRow and go out through UpdateMember into a row
 * array; setters change a field only when CanChange(true) allows it. The child collections are
 * created on first access through Root.Factory and filtered on this role's ID. RefreshCollections
 * refreshes them together and Clear drops them. UpdateWithChildCollections saves the role before
 * its children, so the role row is written ahead of the child rows filtered on its ID.
 */
using System;

using AlnoLix.Tools;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Data;
using ServerLib40;

namespace FendeZo
{
	[ComVisible(true), GuidAttribute("d97eff61-b43b-4565-b7bf-cb05603b43c2"), ClassInterface(ClassInterfaceType.AutoDual)]
	[Description("Repository wide definition of a Role")]
	public class RepositoryRole : DataObjectBase
	{		   
	   internal new const string  OBJECT_TYPE = "RepositoryRole";
	   internal new const Boolean OBJECTGROUP_SSO = false;

	   internal const string MEMBER_ID = "ID";
	   internal const string MEMBER_NAME = "Name";
	   internal const string MEMBER_DESCRIPTION = "Description";


		 private System.Guid m_ID;
		 private string m_Name = String.Empty;
		 private string m_Description = null;
 
// Collections   
		 private AuthorizationObjectRepositoryRoles m_AuthorizationObjectRepositoryRoles = null;  
		 private RepositoryRolePermissions m_RepositoryRolePermissions = null;
// End Collections




		protected internal RepositoryRole(DataCollectionBase Parent, Boolean ReadOnly) : 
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

            // Only collections that were already built are refreshed; unbuilt ones stay null.
            if (m_AuthorizationObjectRepositoryRoles != null)
            m_AuthorizationObjectRepositoryRoles.ForceRefresh();
        
    
            if (m_RepositoryRolePermissions != null)
            m_RepositoryRolePermissions.ForceRefresh();
        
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
						// Dropping the cached collections makes the next property access build
						// them again for the current ID.
						m_AuthorizationObjectRepositoryRoles = null; 
						m_RepositoryRolePermissions = null; 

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
		         

		}

		protected override void UpdateMember(DataTable dt , ref object[] arr)
		{
          // Lazy properties load first so the row gets complete values; this type's LoadLazy adds
          // none.
          if (!LazyLoaded()) LoadLazyProperties(true);
					arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;    
					arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;    
					arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;    

		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
		 if(!IsValid)     return;

		}

                  internal override Boolean UpdateWithChildCollections(Boolean recursive , bool throwException)
                  {
                    if (IsValid)
                    { 
                       // The role itself is written first; if that fails, no child is saved and
                       // false is returned.
                       if (IsCheckedout || IsNew)
                           if (!this.Update(throwException)) return false; 
                             
														// Children are saved only when recursive is true and
														// the collection was built. Permissions go before
														// authorization-object links, and the first failure
														// stops the rest.
														if (recursive && m_RepositoryRolePermissions != null)
                                                   if (!m_RepositoryRolePermissions.UpdateChilds(recursive, throwException)) return false;
                                                  
														if (recursive && m_AuthorizationObjectRepositoryRoles != null)
                                                   if (!m_AuthorizationObjectRepositoryRoles.UpdateChilds(recursive, throwException)) return false;
                                                 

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
		  
      public RepositoryRoles Parent
      {
         [Description("Returns the parent object.")]
         [DispId(50001)]
				 get
				 {
						OnAccess();
						return (RepositoryRoles) m_Parent;
				 }
      }
				  
			
      public RepositoryRoleHistories History
      {
          [DispId(50002)]
					[Description("return the RepositoryRoleHistories collection")]
          get  
					{
							try
							{
								// A new history collection is built on every read, so nothing is
								// cached between calls; any exception is rethrown wrapped in
								// COMTreeException.
								RepositoryRoleHistories col = new RepositoryRoleHistories(this.Root);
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
				  /// unique name of the role
				  /// </summary>
          [Description("unique name of the role")]
          [DispId(100)]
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
				  /// Description of the role
				  /// </summary>
          [Description("Description of the role")]
          [DispId(110)]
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
				  
									 
												public AuthorizationObjectRepositoryRoles AuthorizationObjectRepositoryRoles
												{
													[Description("Returns the main AuthorizationObjectRepositoryRoles collection.")]
													[DispId(100700)]
													get
													{
														try
														{
														// The collection is built once, and only for an
														// object with a non-empty ID; for Guid.Empty the
														// property returns null.
														if (this.m_AuthorizationObjectRepositoryRoles == null && this.Identification() != System.Guid.Empty)
														{
															m_AuthorizationObjectRepositoryRoles = Root.Factory.CreateAuthorizationObjectRepositoryRoles(this, IsReadOnly);
															// The filter compares IDRepositoryRole with this ID
															// in upper case; for example, an ID of a1b2c3d4-...
															// gives a clause ending in
															// IDRepositoryRole='A1B2C3D4-...'.
															m_AuthorizationObjectRepositoryRoles.Init(DataObjectBase.WC_PREFIX + "IDRepositoryRole='" + this.Identification().ToString().ToUpper() + "'");
														}
														return m_AuthorizationObjectRepositoryRoles;
														}
														catch(System.Exception ex)
														{
															// Any failure while building or initializing the
															// collection is rethrown as a COMTreeException that
															// wraps the original.
															throw new COMTreeException(ex);
														}
													}
												}
       
												public RepositoryRolePermissions RepositoryRolePermissions
												{
													[Description("Returns the main RepositoryRolePermissions collection.")]
													[DispId(112300)]
													get
													{
														try
														{
														// Built lazily like
														// AuthorizationObjectRepositoryRoles and filtered on
														// the same IDRepositoryRole column, so both
														// collections hold rows belonging to this role.
														if (this.m_RepositoryRolePermissions == null && this.Identification() != System.Guid.Empty)
														{
															m_RepositoryRolePermissions = Root.Factory.CreateRepositoryRolePermissions(this, IsReadOnly);
															m_RepositoryRolePermissions.Init(DataObjectBase.WC_PREFIX + "IDRepositoryRole='" + this.Identification().ToString().ToUpper() + "'");
														}
														return m_RepositoryRolePermissions;
														}
														catch(System.Exception ex)
														{
															throw new COMTreeException(ex);
														}
													}
												}
	}

} //end of root namespace declaration

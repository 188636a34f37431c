/*
 * Link object that ties one manual SSO user to one SSO role through two GUID columns besides its
 * own ID. All three columns are read in RefreshMember and written in UpdateMember. It has no lazy
 * values, so the lazy-loading and change-flag overrides are empty. The user and role objects are
 * resolved from the root's cache or, when not cached, by a query filtered on their ID. Their
 * setters accept only non-null objects from the same root.
 */
using System;
using System.Data;
using System.Collections.Specialized ;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Objektklasse <see cref="SsoManualUserRole"/>.<br></br>
	/// Zusätzliche Beschreibung : Link-Objekt zur Verbindung von einem SsoManualUser mit einer SsoRole.<br></br>
	/// </summary>

	public class SsoManualUserRole : DataObjectBase
	{
		/// <summary>
		/// Der Name der Klasse aus der Konfigurationsdatei
		/// </summary>
		internal const string CLASSNAME = "SsoManualUserRole";
		/// <summary>
		/// Der Name für den Objekttypen
		/// </summary>
		internal const string OBJECT_TYPE = "SsoRoleAuthenticationObj";
		/// <summary>
		/// Marker für Gruppenzugehörigkeit zu SSO.
		/// </summary>
		internal const bool  OBJECTGROUP_SSO = true;
		
		#region member Properties

		/// <summary>
		/// Column names for the three fields; the update array is filled by looking these names up
		/// in the table's columns.
		/// </summary>
		internal const string	MEMBER_ID	= "ID";
		private System.Guid		m_ID;
		internal const string	MEMBER_IDCOMBAUTHOBJ	= "IDCombAuthObj";
		private System.Guid		m_IDCombAuthObj;
		internal const string	MEMBER_IDROLE	= "IDRole";
		private System.Guid		m_IDRole;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}
		public static string Property_IDCombAuthObj
		{
			get { return MEMBER_IDCOMBAUTHOBJ; }
		}
		public static string Property_IDRole
		{
			get { return MEMBER_IDROLE; }
		}

		#endregion

		#region Konstruktoren...
		internal override StringCollection DataMembers()
		{
			// The three columns in field order; there are no value columns beyond the IDs.
			return new StringCollection() {MEMBER_ID,MEMBER_IDCOMBAUTHOBJ,MEMBER_IDROLE};
		}

		protected internal SsoManualUserRole(DataCollectionBase Parent,bool ReadOnly ):base(Parent,ReadOnly){}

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
			base.Clear();
			
			// Only the two references are reset; the ID stays, so the link keeps its identity.
			this.m_IDCombAuthObj = Guid.Empty;
			this.m_IDRole = Guid.Empty;
			
		}
		
		internal override bool SupportLazyLoading()
		{
			// Returning false reports that this type has nothing to load lazily, which matches the
			// empty LoadLazy and FreeUnchangedLazyProperties below.
			return false;
		}


		internal override void RefreshMember(DataRow dr)
		{
			// Each column's text is converted with ToGuid.
			this.m_ID = dr[MEMBER_ID].ToString().ToGuid();
			
			this.m_IDCombAuthObj = dr[MEMBER_IDCOMBAUTHOBJ].ToString().ToGuid();
			this.m_IDRole = dr[MEMBER_IDROLE].ToString().ToGuid();
			
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			
			// All three IDs are always written; with no change flags, UpdateMemberFinished has
			// nothing to reset.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDCOMBAUTHOBJ)] = this.m_IDCombAuthObj;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = this.m_IDRole;
		}
		
		protected override void UpdateMemberFinished()
		{
			
		}


		protected override void LoadLazy(DataRow dr,bool refresh)
		{
			if(!IsValid){return;}
			
		}
		
		protected override void FreeUnchangedLazyProperties(bool Recursive)
		{
			
		}

		/// <summary>
		/// <see cref="AlnoLix.Tree.DataObjectBase.UpdateWithChildCollections"/>
		/// </summary>
		internal override bool UpdateWithChildCollections(bool Recursive, bool throwException)
		{
			// update parent if parent is also valid
			if (IsValid)
			{
				// Writes only a checked-out or new link; an invalid link, or one that is neither,
				// returns true without an update.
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
		public SsoManualUserRoles Parent
		{
			get 
			{
				this.OnAccess();
				// Throws InvalidCastException if the parent collection is another type.
				return (SsoManualUserRoles) this.m_Parent;
			}
		}

		/// <summary>
		/// Zugriff auf alle History-Einträge des Objekts.
		/// </summary>
		public SsoManualUserRoleHistories History
		{
			get
			{
				// A histories collection is requested from the factory on each access and not kept
				// here.
				return this.Root().Factory.CreateSsoManualUserRoleHistories(this.Root(),this);
			}
		}
		public System.Guid SsoManualUserID 
		{
			get
			{
				
				return this.m_IDCombAuthObj;
			}
			// Stores the user ID directly, without CanChange or SetChanged.
			internal set
			{
				
				this.m_IDCombAuthObj = value;
			}
		}

		public SsoManualUser SsoManualUser 
		{
			get
			{
				// This getter reads the stored ID without calling OnAccess first.
				if( this.m_IDCombAuthObj != Guid.Empty)
				{
					// A cached object of the right type is returned. Otherwise a collection is
					// initialized with a filter on the user's upper-cased ID and then indexed by
					// the GUID.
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
					// An empty user ID is an error rather than a null result.
					throw new AlnoLix.Tree.EmptyMemberPropertyException( ObjectType(), Identification(),   "SsoManualUser");
				}
				
			}
			set
			{
				if (Root().AllowSetterToRefreshMember) { OnAccess(); }
				// When CanChange(true) refuses, the setter returns silently with nothing stored.
				if (!CanChange(true)) {return;}
				if (value != null)
				{
					// Objects from another root are refused with
					// InconsistentMemberPropertyException carrying both CosID values.
					if(this.Root() == value.Root())
					{
						this.m_IDCombAuthObj = value.Identification();
					}
					else
					{
						throw new AlnoLix.Tree.InconsistentMemberPropertyException(AlnoLix.Tree.InconsistentMemberPropertyException.Property.Root,ObjectType(),this.Root().CosID, value.Root().CosID ) ; // Inkonsitent's CID's:
					}
				}
				else
				{
					// Null cannot clear the link; it throws.
					throw new AlnoLix.Tools.DWCoreEmptyArgumentException( "SsoManualUser" );
				}
				SetChanged();
			}
		}
		

		public System.Guid SsoRoleID 
		{
			get
			{
				
				return this.m_IDRole;
			}
			// Assigns the role ID directly with no change tracking.
			internal set
			{
				
				this.m_IDRole = value;
			}
		}

		public SsoRole SsoRole 
		{
			get
			{
				if( this.m_IDRole != Guid.Empty)
				{
					// Uses the same cache-then-query lookup as the user, here for SsoRole.
					ITreeBase objElement = this.Root().Cache.GetObject(this.m_IDRole);
					if(objElement is SsoRole)
					{
						return (SsoRole) objElement;
					}
					else
					{
						AlnoLix.Tree.SsoRoles objects = this.Root().Factory.CreateSsoRoles(null,this.IsReadOnly);
						objects.Init(AlnoLix.Tree.DataObjectBase.WC_PREFIX + AlnoLix.Tree.SsoRole.Property_ID +"='" +this.m_IDRole.ToString().ToUpper() +"'" );
						return objects[this.m_IDRole];
					}
				}
				else
				{
					// An unset role ID throws instead of returning null.
					throw new AlnoLix.Tree.EmptyMemberPropertyException( ObjectType(), Identification(),   "SsoRole");
				}
				
			}
			set
			{
				if (Root().AllowSetterToRefreshMember) { OnAccess(); }
				if (!CanChange(true)) {return;}
				if (value != null)
				{
					if(this.Root() == value.Root())
					{
						// Only the role's identification is stored; the role object itself is not
						// kept.
						this.m_IDRole = value.Identification();
					}
					else
					{
						throw new AlnoLix.Tree.InconsistentMemberPropertyException(AlnoLix.Tree.InconsistentMemberPropertyException.Property.Root,ObjectType(),this.Root().CosID, value.Root().CosID ) ; // Inkonsitent's CID's:
					}
				}
				else
				{
					throw new AlnoLix.Tools.DWCoreEmptyArgumentException( "SsoRole" );
				}
				// SetChanged is reached only after a non-null role from the same root has been
				// stored.
				SetChanged();
			}
		}
		


		#endregion

		#region Beziehungen

		#endregion


		#endregion




	}
}

using System;
using System.Collections.Specialized;
using System.Data;

using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Logging;
using AlnoLix.Tools;
using AlnoLix.Tools.Base;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Beschreibung einer VisualFrameworkRoleAuthorizationObject.
	///</summary>
	public class VisualFrameworkRoleAuthorizationObject : DataObjectBase
	{
		#region statische definitionen der Objekteigenschaften

			// Definitionen der Klasse
			internal const string CLASSNAME = "VisualFrameworkRoleAuthorizationObject";
			// Definitionen des Objektes
			internal const string OBJECT_TYPE = "ModelRoleAuthorizationObject";
			// Allgemeine Definitionen
			internal const bool OBJECTGROUP_SSO = false;		
			//--- Eigenschaft ID der Klasse VisualFrameworkRoleAuthorizationObject---------------
			// da die interne Bezeichnung unter der die Eigenschaft in der Datenbank abgebildet hat,
			// von der Bezeichung die der Member im Code trägtabweichen darf,
			// werden die internen Namen entsprechend definiert
			//
			//Definition für alle generischen Basisroutinen
			//öffentliche Strings (Member und Property haben den selben Namen)
			internal const string MEMBER_ID = "ID";
			//private Strings (m_...) (Member und Property haben nicht den selben Namen)

			//--- Eigenschaft Role der Klasse VisualFrameworkRoleAuthorizationObject---------------
			// da die interne Bezeichnung unter der die Eigenschaft in der Datenbank abgebildet hat,
			// von der Bezeichung die der Member im Code trägtabweichen darf,
			// werden die internen Namen entsprechend definiert
			//
			//Definition für alle generischen Basisroutinen
			//öffentliche Strings (Member und Property haben den selben Namen)
			internal const string MEMBER_IDROLE = "IDRole";
			//private Strings (m_...) (Member und Property haben nicht den selben Namen)

			//--- Eigenschaft AuthorizationObject der Klasse VisualFrameworkRoleAuthorizationObject---------------
			// da die interne Bezeichnung unter der die Eigenschaft in der Datenbank abgebildet hat,
			// von der Bezeichung die der Member im Code trägtabweichen darf,
			// werden die internen Namen entsprechend definiert
			//
			//Definition für alle generischen Basisroutinen
			//öffentliche Strings (Member und Property haben den selben Namen)
			internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
			//private Strings (m_...) (Member und Property haben nicht den selben Namen)

		#endregion

		#region statische Methoden der Eigenschaften

			public static string Property_ID 
			{
				get { return VisualFrameworkRoleAuthorizationObject.MEMBER_ID; }
			}


			public static string Property_IDRole 
			{
				get { return VisualFrameworkRoleAuthorizationObject.MEMBER_IDROLE; }
			}


			public static string Property_IDAuthorizationObject 
			{
				get { return VisualFrameworkRoleAuthorizationObject.MEMBER_IDAUTHORIZATIONOBJECT; }
			}

		/// <summary>
		/// Lists the columns written back to the database; a property left out here is neither
		/// loaded by name nor saved.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			// Die Liste der in den Datenbank gespiegelten Properties zurückgegeben. 
			StringCollection dataMembers = new StringCollection();
		
			dataMembers.Add(MEMBER_ID);
			dataMembers.Add(MEMBER_IDROLE);
			dataMembers.Add(MEMBER_IDAUTHORIZATIONOBJECT);

			return dataMembers;
		}

		#endregion

		protected internal VisualFrameworkRoleAuthorizationObject(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		#region Überschreibung der Pflichtmethoden für diese Klasse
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

		/// <summary>
		/// Returns an empty string, so these assignments have no display name.
		/// </summary>
		public override string IdentificationName()
		{
			return string.Empty; 
		} 

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		public static new string ObjectName()
		{
			return OBJECT_TYPE;
		}
		#endregion

		protected  override void RefreshCollections()
		{
			// Referenzen zu den bereit gestellten Collections löschen
			if(m_ID==Guid.Empty)
			{
				// neue Objekte haben noch keine Guid
				return ;
			}
		}
		protected override bool MakeNameUnique()
		{
			return false;
		}

		protected internal override void Clear()
		{
			base.Clear();
			m_IDRole = Guid.Empty;
			m_IDAuthorizationObject = Guid.Empty;
		}
		internal override bool SupportLazyLoading()
		{
			return false;
		}

		internal override void RefreshMember(DataRow dr)
		{

			// Both foreign keys are read through DWConvertion.ToGuid, so they are stored as Guid
			// text.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
		}

		/// <summary>
		/// IndexOf returns -1 for a missing column, and indexing with -1 throws, so the table must
		/// contain all three columns.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID; 
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole; 
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject; 
		}
	
		protected override void UpdateMemberFinished()
		{
		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (IsValid)
			{
			}
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		/// <summary>
		/// Saves only valid objects that are new or checked out; with no child collections,
		/// recursive has no effect.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid) 
			{
				if (IsCheckedout || IsNew)	
				{
					if(! Update(throwException)) return false;
				}
			}
			return true;
		}

		public Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public VisualFrameworkRoleAuthorizationObjects Parent
		{
			get
			{
				OnAccess();
				return (VisualFrameworkRoleAuthorizationObjects)m_Parent;
			}
		}
		
		public VisualFrameworkRoleAuthorizationObjectHistories History
		{
			get
			{
				// Each read builds a new history collection through the factory; nothing is kept
				// between calls.
				return this.Root().Factory.CreateVisualFrameworkRoleAuthorizationObjectHistories(this.Root(), this);
			}
		}

		/// <summary>
        /// Setzt die Zuordnung der Rolle für  das Zugriffsrecht.
        /// </summary>
		public Guid VisualFrameworkRoleID
		{
			get
			{
 				return m_IDRole;
			}
			// This internal setter changes the id without CanChange or SetChanged, so the change
			// is not flagged for saving.
			internal set					// Guid
			{
				m_IDRole = value;
			}
		}

		/// <summary>
        /// Gibt den Zugriff auf die Rolle für  das Zugriffsrecht.
        /// </summary>
		public VisualFrameworkRole VisualFrameworkRole
		{
			get
			{
				if (m_IDRole!=Guid.Empty)
				{
					// The cache is tried first; the database is queried only if the cached object
					// is missing or of another type.
					ITreeBase  member= this.Root().Cache.GetObject(m_IDRole);
					if (member is VisualFrameworkRole)
					{
						return (VisualFrameworkRole)member;
					}
					VisualFrameworkRoles members = this.Root().Factory.CreateVisualFrameworkRoles(null, this.IsReadOnly);
					// The id is put into the filter upper-cased, the same form used in the other
					// lookups in these files.
					members.Init(WC_PREFIX +"ID='"+ m_IDRole.ToString().ToUpper()+"'");
					// A role that does not exist may throw or return null, depending on
					// IndexerThrowsException.
					return members[m_IDRole];
				}
				// An unset role throws and never returns null.
				throw new EmptyMemberPropertyException(ObjectType(),Identification(), "VisualFrameworkRole");
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess(); 
				}
				if (CanChange(true))
				{
					if ( value != null )
					{
						// Only an object under the same Root is accepted; a role from another root
						// throws.
						if ( Root() == value.Root() )
						{
							m_IDRole = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("VisualFrameworkRole");
					}
					SetChanged();
				}
			}
		}

		/// <summary>
        /// Setzt die Zuordnung des Berechtigungsobjektes.
        /// </summary>
		public Guid AuthorizationObjectID
		{
			get
			{
 				return m_IDAuthorizationObject;
			}
			// This internal setter changes the id without CanChange or SetChanged, so the change
			// is not flagged for saving.
			internal set					// Guid
			{
				m_IDAuthorizationObject = value;
			}
		}

		/// <summary>
        /// Gibt den Zugriff auf des Berechtigungsobjekt.
        /// </summary>
		public AuthorizationObject AuthorizationObject
		{
			get
			{
				if (m_IDAuthorizationObject!=Guid.Empty)
				{
					// The cache is tried first; the database is queried only if the cached object
					// is missing or of another type.
					ITreeBase  member= this.Root().Cache.GetObject(m_IDAuthorizationObject);
					if (member is AuthorizationObject)
					{
						return (AuthorizationObject)member;
					}
					AuthorizationObjects members = this.Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
					members.Init(WC_PREFIX +"ID='"+ m_IDAuthorizationObject.ToString().ToUpper()+"'");
					// An authorization object that does not exist may throw or return null,
					// depending on IndexerThrowsException.
					return members[m_IDAuthorizationObject];
				}
				// An unset authorization object throws and never returns null.
				throw new EmptyMemberPropertyException(ObjectType(),Identification(), "AuthorizationObject");
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess(); 
				}
				if (CanChange(true))
				{
					if ( value != null )
					{
						// Only an object under the same Root is accepted; an authorization object
						// from another root throws.
						if ( Root() == value.Root() )
						{
							m_IDAuthorizationObject = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("AuthorizationObject");
					}
					SetChanged();
				}
			}
		}

		//--- Member ID der Klasse VisualFrameworkRoleAuthorizationObject---------------
		private Guid m_ID;
		//--- Member Role der Klasse VisualFrameworkRoleAuthorizationObject---------------
		private Guid m_IDRole;
		//--- Member AuthorizationObject der Klasse VisualFrameworkRoleAuthorizationObject---------------
		private Guid m_IDAuthorizationObject;
	}
}

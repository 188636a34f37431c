/*
 * Represents an object that holds references to a visual framework and a visual framework menu,
 * stored as three Guid columns and run through the DataObjectBase lifecycle. The column names are
 * constants, exposed through static Property_ getters and listed by DataMembers. RefreshMember
 * reads a row into the fields, and UpdateMember writes them back into an array indexed by column
 * position. The VisualFramework and VisualFrameworkMenu getters resolve stored ids through the
 * root's cache, falling back to a filtered collection. Their setters store only the referenced
 * object's id after a same-root check. Lazy loading is switched off.
 */
using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Security;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Resource;
using AlnoLix.SSOAuthentication;
using Torvodex.Common.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for VisualFrameworkMainMenu.
	/// </summary>
	public class VisualFrameworkMainMenu : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text, and both ObjectType and ObjectName return
		/// CLASSNAME.
		/// </summary>
		internal const string CLASSNAME = "VisualFrameworkMainMenu";
		internal const string OBJECT_TYPE = "VisualFrameworkMainMenu";
		/// <summary>
		/// Returned by IsSsoMember, so this type reports false there.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = false;

		#region DataMember names
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDVISUALFRAMEWORK = "IDVisualFramework";
		internal const string MEMBER_IDVISUALFRAMEWORKMENU = "IDVisualFrameworkMenu";
		#endregion

		#region Public member names
		public static string Property_ID
		{
			get
			{
				return VisualFrameworkMainMenu.MEMBER_ID;
			}
		}

		public static string Property_IDVisualFramework
		{
			get
			{
				return VisualFrameworkMainMenu.MEMBER_IDVISUALFRAMEWORK;
			}
		}

		public static string Property_IDVisualFrameworkMenu
		{
			get
			{
				return VisualFrameworkMainMenu.MEMBER_IDVISUALFRAMEWORKMENU;
			}
		}

		#endregion

		#region Members
		private Guid m_ID;
		private Guid m_IDVisualFramework;
		private Guid m_IDVisualFrameworkMenu;
		#endregion

		/// <summary>
		/// Return the DataMember names
		/// </summary>
		internal override StringCollection DataMembers()
		{
			// A fresh collection is built on each call, in the order ID, IDVisualFramework,
			// IDVisualFrameworkMenu. Callers may change it without affecting later calls.
			StringCollection strCol;
			strCol = new StringCollection();
			strCol.Add(VisualFrameworkMainMenu.MEMBER_ID);
			strCol.Add(VisualFrameworkMainMenu.MEMBER_IDVISUALFRAMEWORK);
			strCol.Add(VisualFrameworkMainMenu.MEMBER_IDVISUALFRAMEWORKMENU);
			return strCol;
		}

		protected internal VisualFrameworkMainMenu(DataCollectionBase Parent, bool ReadOnly):
			base(Parent, ReadOnly)
		{
		}
		/// <summary>
		/// m_ID is this object's identity. The internal overload below sets it, and
		/// IdentificationColumn names the column that holds it.
		/// </summary>
		public override System.Guid Identification()
		{
			return m_ID;
		}

		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}

		internal override string IdentificationColumn()
		{
            return VisualFrameworkMainMenu.MEMBER_ID;
        }

		
		internal override bool IsSsoMember()
		{
			return VisualFrameworkMainMenu.OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		public override string IdentificationName()
		{
			return String.Empty;
		}

		public override string ObjectType()
		{
			return VisualFrameworkMainMenu.CLASSNAME;
		}
		public static string ObjectName()
		{
			return VisualFrameworkMainMenu.CLASSNAME;
		}

		protected override void RefreshCollections()
		{
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}
		/// <summary>
		/// After the base reset, both reference ids become Guid.Empty. As a result, the
		/// VisualFramework and VisualFrameworkMenu getters throw EmptyMemberPropertyException until
		/// new values are set.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear ();
			m_IDVisualFramework = System.Guid.Empty;
			m_IDVisualFrameworkMenu = System.Guid.Empty;
		}
		#region Translator functions

		internal override bool SupportLazyLoading()
		{
			return false;
		}

		/// <summary>
		/// Each column value is turned into its string form before DWConvertion.ToGuid, so the
		/// conversion always works on text whatever type the row column has.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[VisualFrameworkMainMenu.MEMBER_ID].ToString());
			m_IDVisualFramework = DWConvertion.ToGuid(dr[VisualFrameworkMainMenu.MEMBER_IDVISUALFRAMEWORK].ToString());
			m_IDVisualFrameworkMenu = DWConvertion.ToGuid(dr[VisualFrameworkMainMenu.MEMBER_IDVISUALFRAMEWORKMENU].ToString());
		}

		/// <summary>
		/// Each field goes into the slot whose index IndexOf finds for its column name, so the
		/// array follows the table's column order, not DataMembers. A missing column gives -1, and
		/// the assignment then throws.
		/// </summary>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(VisualFrameworkMainMenu.MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(VisualFrameworkMainMenu.MEMBER_IDVISUALFRAMEWORK)] = m_IDVisualFramework;
			arr[dt.Columns.IndexOf(VisualFrameworkMainMenu.MEMBER_IDVISUALFRAMEWORKMENU)] = m_IDVisualFrameworkMenu;
		}
		protected override void UpdateMemberFinished()
		{
		}
		#endregion

		#region Lazy loading support
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (IsValid == false)
			{
			}
		}
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}
		#endregion

		#region Recursive update
		/// <summary>
		/// Update runs only for an object that is still valid and is either checked out or new. An
		/// invalid object, or one that is neither, returns true without saving. There are no child
		/// collections to walk.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (this.IsValid) //Not destroyed
			{
				if (IsCheckedout || this.IsNew)
				{
					if (Update(throwException) == false)
					{
						return false;
					}
				}
			}
			return true;
		}
		#endregion

		#region Public Properties

		/// <summary>
		/// 			
		/// Get entity ID.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		#region Parent object
		/// <summary>
		/// OnAccess runs before the cast, and the explicit cast throws if m_Parent is some other
		/// collection type.
		/// </summary>
		public VisualFrameworkMainMenus Parent
		{
			get
			{
				OnAccess();
				return(VisualFrameworkMainMenus)m_Parent;
			}
		}

		#endregion
		#region History support functions
		/// <summary>
		/// Each read asks the root's factory for a new histories object for this menu link.
		/// </summary>
		public VisualFrameworkMainMenuHistories History
		{
			get
			{
				return this.Root().Factory.CreateVisualFrameworkMainMenuHistories(this.Root(), this);

			}
		}
		#endregion
		#region Reference members
		/// <summary>
		/// Gives raw access to the id. The internal setter changes it without the CanChange check
		/// or the SetChanged call made by the VisualFramework setter.
		/// </summary>
		public System.Guid VisualFrameworkID
		{
			get
			{
				return m_IDVisualFramework;
			}
			internal set			
			{
				m_IDVisualFramework = value;
			}
		}

		/// <summary>
		/// Resolution works in two steps. A cached object under the id is returned only if it is a
		/// VisualFramework. Otherwise, a parentless VisualFrameworks collection is initialised with
		/// the filter ID='&lt;upper-case id&gt;', and its Guid indexer result is returned.
		/// </summary>
		public VisualFramework VisualFramework
		{
			get
			{
				if (m_IDVisualFramework != System.Guid.Empty)
				{
					ITreeBase res = this.Root().Cache.GetObject(m_IDVisualFramework);
					if (res is VisualFramework)
					{
						return (VisualFramework)res;
					}
					else
					{
						VisualFrameworks fCol = this.Root().Factory.CreateVisualFrameworks(null, IsReadOnly);
						fCol.Init(WC_PREFIX+"ID='"+ m_IDVisualFramework.ToString().ToUpper()+"'");
						return fCol[m_IDVisualFramework];
					}
				}
				else
				{
						throw new EmptyMemberPropertyException(ObjectType(), Identification(), "VisualFramework");
				}
			}
			set
			{
				// When the root allows it, OnAccess runs before the change check.
				if(this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// If CanChange returns false, nothing is stored and SetChanged is not called.
				// Otherwise a null value throws DWCoreEmptyArgumentException. An object from
				// another root, compared by reference, throws with both roots' CosID values. Only
				// a value passing both checks has its id stored and is marked changed.
				if (CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
						{
							m_IDVisualFramework = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);	
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("VisualFramework");
					}

					SetChanged();
				}
			}
		}


		public System.Guid VisualFrameworkMenuID
		{
			get
			{
				return m_IDVisualFrameworkMenu;
			}
			internal set			
			{
				m_IDVisualFrameworkMenu = value;
			}
		}

		/// <summary>
		/// Resolves like VisualFramework but falls back to VisualFrameworkMenus. That collection's
		/// Guid indexer returns null for an absent id, or throws
		/// MemberDoesNotExistOrIsNotAccessibleException when the root's IndexerThrowsException is
		/// set.
		/// </summary>
		public VisualFrameworkMenu VisualFrameworkMenu
		{
			get
			{
				if (m_IDVisualFrameworkMenu != System.Guid.Empty)
				{
					ITreeBase res = this.Root().Cache.GetObject(m_IDVisualFrameworkMenu);
					if (res is VisualFrameworkMenu)
					{
						return (VisualFrameworkMenu)res;
					}
					else
					{
						VisualFrameworkMenus fCol = this.Root().Factory.CreateVisualFrameworkMenus(null, IsReadOnly);
						fCol.Init(WC_PREFIX+"ID='"+ m_IDVisualFrameworkMenu.ToString().ToUpper()+"'");
						return fCol[m_IDVisualFrameworkMenu];
					}
				}
				else
				{
						throw new EmptyMemberPropertyException(ObjectType(), Identification(), "VisualFrameworkMenu");
				}
			}
			set
			{
				if(this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
						{
							m_IDVisualFrameworkMenu = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);	
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("VisualFrameworkMenu");
					}

					SetChanged();
				}
			}
		}


		#endregion

		#endregion
	}
}

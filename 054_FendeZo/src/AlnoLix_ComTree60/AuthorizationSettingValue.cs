/*
 * Holds one setting value that links a setting ID to an authorization object ID. The base class
 * drives loading and saving. RefreshMember copies a database row's four columns into the private
 * fields, and UpdateMember writes the same fields back into a result row by column name. Getters
 * call OnAccess before returning a field, and setters pass through CanChange and then SetChanged.
 * There are no child collections, so RefreshCollections does no work and
 * UpdateWithChildCollections saves only this object.
 */
using System;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Data;
using AlnoLix.ServerAPI.Connect;
using AlnoLix.ServerAPI.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Database.Stamp;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database.Archive;
using AlnoLix.Tools.Log;

namespace AlnoLix_ComTree60
{
	/// Object <c>AuthorizationSettingValue</c>
	/// <summary>
	/// User specific global setting
	/// </summary>
	[Guid("978be28c-2e44-4c85-a03b-c1a32c35714a")]
	[Description("User specific global setting")]
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	public class AuthorizationSettingValue : DataObjectBase
	{
		/// <summary>
		/// OBJECT_TYPE is returned both by ObjectType and by the static ObjectName, so the instance
		/// and the type report the same string.
		/// </summary>
		internal const string OBJECT_TYPE = "AuthorizationSettingValue";
		internal const bool OBJECTGROUP_SSO = false;
		/// <summary>
		/// These column names are used to read rows in RefreshMember and to place values in
		/// UpdateMember. Changing one affects both directions.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDSETTING = "IDSetting";
		internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
		internal const string MEMBER_VALUE = "Value";

		private System.Guid m_ID;
		private System.Guid m_IDSetting;
		private System.Guid m_IDAuthorizationObject;
		/// <summary>
		/// m_Value is null when the column holds DBNull, and UpdateMember writes it back as null.
		/// </summary>
		private string m_Value;

		/// AuthorizationSettingValue
		/// <param name="Parent"> The parent collection object</param>
		/// <param name="ReadOnly"> Defines <c>True</c> if server object is to open read-only</param>
		protected internal AuthorizationSettingValue(DataCollectionBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}

		#region class methods

		/// Identification
		[ComVisible(false)]
		public override System.Guid Identification()
		{
			return m_ID;
		}

		/// Identification
		/// <param name="ID"> New object key</param>
		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}

		/// IdentificationColumn
		internal override string IdentificationColumn()
		{
			return (MEMBER_ID);
		}

		/// IsSsoMember - Identifies wether this kernel Object is a SingleSignon authentication object
		internal override bool IsSsoMember()
		{
			return (OBJECTGROUP_SSO);
		}

		/// MultipleParentType
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// IdentificationName
		[ComVisible(false)]
		public override string IdentificationName()
		{
			// The object has no name field, so its identification name is always the empty string.
			return (string.Empty);
		}

		/// ObjectType
		[ComVisible(false)]
		public override string ObjectType()
		{
			return (OBJECT_TYPE);
		}

		/// ObjectName
		[ComVisible(false)]
		public static string ObjectName()
		{
			return (OBJECT_TYPE);
		}

		/// RefreshCollections
		protected override void RefreshCollections()
		{
			// Start Refresh of all available child collections
			if (this.ID == Guid.Empty.ToString())
				return;
		}

		/// MakeNameUnique
		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// Clear
		protected internal override void Clear()
		{
			// The base is cleared first, then the references and the value are reset. m_ID is left
			// as it was.
			base.Clear();
			m_IDSetting = Guid.Empty;
			m_IDAuthorizationObject = Guid.Empty;
			m_Value = null;
		}

		/// RefreshMember
		/// <param name="dr">The data row containing the data</param>
		internal override void RefreshMember(DataRow dr)
		{
			// Each ID column is passed through ToString before it is converted to a Guid.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDSetting = DWConvertion.ToGuid(dr[MEMBER_IDSETTING].ToString());
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
			// Value is the only nullable column here. DBNull maps to null; any other content is
			// cast to string, and that cast throws if the cell holds a non-string type.
			if (!(dr[MEMBER_VALUE] is DBNull))
			{
				m_Value = (string)dr[MEMBER_VALUE];
			}
			else
			{
				m_Value = null;
			}
		}

		/// UpdateMember
		/// <param name="dt"> resulttable</param>
		/// <param name="arr"> resultrow</param>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Lazy properties are loaded before the row is filled. For this type LoadLazy only
			// reads IsValid.
			if (!LazyLoaded())
			{
				LoadLazyProperties(true);
			}
			// Columns.IndexOf returns -1 for a missing column, so each of these four columns must
			// exist in dt or the array write throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDSETTING)] = m_IDSetting;
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
			arr[dt.Columns.IndexOf(MEMBER_VALUE)] = m_Value;
		}

		#endregion

		/// LoadLazy
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			// IsValid is read and the result is discarded; this type has no lazily loaded fields
			// to fill from dr.
			bool b = this.IsValid;
		}

		#region Update with child collections

		/// UpdateWithChildCollections
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// An invalid object is skipped and counts as success. A valid object is saved only
			// when it is checked out or new, and a failed Update returns false. There are no child
			// collections to walk.
			if (this.IsValid)
			{
				if (this.IsCheckedout || this.IsNew)
				{
					if (!this.Update(throwException))
					{
						return false;
					}
				}
			}
			return true;
		}
		#endregion

		#region Public members and properties

		[DispId(50000)]
		[Description("read-only ID of the data object")]
		public string ID
		{
			get { return m_ID.ToString(); }
		}

		/// Parent
		[Description("Returns the parent object.")]
		[DispId(50001)]
		public AuthorizationSettingValues Parent
		{
			get
			{
				OnAccess();
				return (AuthorizationSettingValues)m_Parent;
			}
		}

		[DispId(50002)]
		[Description("return the AuthorizationSettingValueHistories collection")]
		public AuthorizationSettingValueHistories History
		{
			get
			{
				try
				{
					// A new history collection is built and initialised on every read; it is not
					// kept in a field.
					AuthorizationSettingValueHistories coll = new AuthorizationSettingValueHistories(Root);
					coll.Init(this);
					return (coll);
				}
				catch (System.Exception exp)
				{
					throw new COMTreeException(exp);
				}
			}
		}

		[DispId(120)]
		[Description("Referenced ID of custom or manual authentication object user or group")]
		public AuthorizationObject AuthorizationObject
		{
			get
			{
				try
				{
					// An empty reference throws EmptyMemberPropertyException, which the catch
					// below wraps in COMTreeException like every other failure.
					if (m_IDAuthorizationObject != Guid.Empty)
					{
						// Each read creates a standalone collection, filtered to the one
						// referenced ID, and then looks the object up by Guid.
						AuthorizationObjects coll = Root.Factory.CreateAuthorizationObjects(null, IsReadOnly);
						// The filter is WC_PREFIX followed by ID='<referenced Guid in upper
						// case>'.
						coll.Init(DataObjectBase.WC_PREFIX + MEMBER_ID + "='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
						return (coll.ItemByGuid(m_IDAuthorizationObject));
					}
					else
					{
						throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "AuthorizationObject");
					}
				}
				catch (System.Exception exp)
				{
					throw new COMTreeException(exp);
				}
			}
			set
			{
				try
				{
					// The value must be non-null and belong to the same Root. A different Root
					// throws with both CosIDs, and null throws instead of clearing the reference.
					if (CanChange(true) == true)
					{
						if (value != null)
						{
							if (Root == value.Root)
							{
								m_IDAuthorizationObject = value.Identification();
							}
							else
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root.CosID, value.Root.CosID);
						}
						else
						{
							throw new AlnoLix.Tools.DWCoreEmptyArgumentException("AuthorizationObject");
						}
						// The object is marked changed only after a valid reference has been
						// stored.
						SetChanged();
					}
				}
				catch (System.Exception exp)
				{
					throw new COMTreeException(exp);
				}
			}
		}

		[DispId(130)]
		[Description("Value of the setting")]
		public string Value
		{
			get
			{
				OnAccess();
				return (m_Value);
			}
			set
			{
				// null is accepted as a value. If CanChange returns false, the assignment is
				// skipped without an error.
				if (CanChange(true) == true)
				{
					m_Value = value;
					SetChanged();
				}
			}
		}

		#endregion
	}
}

using System;
using System.ComponentModel;
using System.Data;
using System.Runtime.InteropServices;



namespace FendeZo
{
	/// <summary>
	/// The data object class SsoPropertyDefinitionSet
	/// </summary>
	[ComVisible(true), ClassInterface(ClassInterfaceType.AutoDual),
	Description("User property definition set")]
	[GuidAttribute("a4b22b55-fc1b-4d53-8d81-5d15d0667f40")]
	public class SsoPropertyDefinitionSet : DataObjectBase
	{
		/// <summary>
		/// This type name is both the ObjectType value and the ObjectName value used by the COM
		/// tree.
		/// </summary>
		internal const string OBJECT_TYPE = "SsoPropertyDefinitionSet";	
		internal const bool OBJECTGROUP_SSO = true;

		

		#region member names

		// note that "MEMBER_ID" and "ID" are the abstract class column names. No exposed name in DB; 
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";		
		internal const string MEMBER_DESCRIPTION = "Description";

		#endregion

		#region member type variables
		private System.Guid m_ID;
		private string m_Name = string.Empty;
		private string m_Description;

		private SsoPropertyDefinitions m_SsoPropertyDefinitions;
		#endregion


		protected internal SsoPropertyDefinitionSet(DataCollectionBase Parent, bool ReadOnly) :
			base(Parent, ReadOnly)
		{
		}

		[ComVisible(false)]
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
			return MEMBER_ID;
		}

		/// <summary>
		/// Marks this node as part of the single-sign-on object group.
		/// </summary>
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
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

        [ComVisible(false)]
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}

		/// <summary>
		/// Nothing is refreshed while the object has an empty id, so child collections created for
		/// an unsaved object survive a save followed by a refresh.
		/// </summary>
		protected override void RefreshCollections()
		{	
			// check if reset all our references to child object collections
			if (this.ID == Guid.Empty.ToString())
			{
				// do not delete the new collections. The user may just create a new object after save
				return;
			}

			// check if we have child object collections, if true refresh them too
			if (m_SsoPropertyDefinitions != null)
			{
				m_SsoPropertyDefinitions.ForceRefresh();
			}
		}

		/// <summary>
		/// Returning false means the base class does not change the name to make it unique; keeping
		/// Name unique is left to callers.
		/// </summary>
		protected override bool MakeNameUnique()
		{
			return false;
		}

		protected internal override void Clear()
		{
			base.Clear();

			//clear the unqiue name
			m_Name = string.Empty;
			m_Description = null;

			// Dropping the child collection makes the next SsoPropertyDefinitions access load it
			// again, as long as the id is not empty.
			m_SsoPropertyDefinitions = null;
		}


		/// <summary>
		/// set member attributes from database values
		/// </summary>
		/// <param name="dr"></param>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// ID and Name must be present in the row; only Description may be DBNull, which maps
			// to null.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_Name = (string)dr[MEMBER_NAME];
			if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
			{
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			}
			else
			{
				m_Description = null;
			}
		}

		/// <summary>
		/// prepare attributes to insert into database
		/// </summary>
		/// <param name="dt"></param>
		/// <param name="arr"></param>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			// Lazy properties are loaded before columns are written, so an update never stores
			// values that were never loaded.
			if (!LazyLoaded())
			{
				LoadLazyProperties(true);
			}

			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			// Each member is written by column name; a missing column gives IndexOf -1, and
			// writing to index -1 throws.
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
		}

		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (IsValid)
			{
				return;
			}
		}


		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Invalid objects are skipped and count as success.
			if (IsValid)
			{
				// update this object first
				if (this.IsCheckedout || this.IsNew)
				{
					// if we throw exception we already reported the exception
					if(! this.Update(throwException))
            		{
						return false; 
					}
				}

				// check if we need to update child object collections to;
				if (recursive  && (m_SsoPropertyDefinitions != null))
				{
					// if we throw exception we already reported the exception
					if(! m_SsoPropertyDefinitions.UpdateChilds(recursive, throwException))
					{
						return false; 
					}
				}
			}

			return true;
		}


		#region Properties and functions

        /// <summary>
		/// ID
		/// </summary>
		[DispId(50000),
		Description("read-only ID of the data object")]
		public string ID
		{
			get
			{
				// Read without OnAccess, so new or not yet loaded objects can be identified.
				return m_ID.ToString();
			}  // no check access, the object may be new
		}

        /// <summary>
		/// Parent
		/// </summary>
		[DispId(50001),
		Description("Returns the parent object.")]
		public SsoPropertyDefinitionSets Parent
		
		{
			get
			{
				OnAccess();
				return (SsoPropertyDefinitionSets)m_Parent;
			}
		}

        /// <summary>
		/// History
		/// </summary>
		[DispId(50002),
		Description("return the SsoPropertyDefinitionSetHistories collection")]
		public SsoPropertyDefinitionSetHistories History
		{
			get
			{
				SsoPropertyDefinitionSetHistories p;
				try
				{
				    // Each read builds a fresh history collection from the database; callers
				    // should keep the reference instead of reading the property repeatedly.
				    p = new SsoPropertyDefinitionSetHistories(Root);
				    p.Init(this);
				}
				catch(Exception x)
				{
					throw new COMTreeException(x);
				}


				return p;
			}
		}

       

        /// <summary>
		/// Unique name of the property definition set
		/// </summary>
		[DispId(110),
		Description("Unique name of the property definition set")]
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
		/// Decription of the property set
		/// </summary>
		[DispId(120),
		Description("Decription of the property set")]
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
		/// SsoPropertyDefinitions
		/// </summary>
		[DispId(130),
		Description("Returns the main SsoPropertyDefinitions collection.")]
		public SsoPropertyDefinitions SsoPropertyDefinitions
		{
			get
			{
				try
				{
                    // do not lazy load new object
					if((m_SsoPropertyDefinitions == null) && (this.Identification() != System.Guid.Empty))
					{
						m_SsoPropertyDefinitions = this.Root.Factory.CreateSsoPropertyDefinitions(this, IsReadOnly); 

						// The filter puts the upper-cased GUID in quotes after WC_PREFIX, for
						// example
						// IDSsoPropertyDefinitionSet='3F2504E0-4F89-11D3-9A0C-0305E82C3301'.
						m_SsoPropertyDefinitions.Init(WC_PREFIX + "IDSsoPropertyDefinitionSet='" + this.Identification().ToString().ToUpper() + "'");
					}
				}
				catch(Exception x)
				{
					throw new COMTreeException(x);
				}


				return m_SsoPropertyDefinitions;
			}
		}

		#endregion

	}
}

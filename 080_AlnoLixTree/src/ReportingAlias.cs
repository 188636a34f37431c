/*
 * Represents one stored link between a project alias and a reporting, identified by its own Guid
 * and holding the two target Guids. RefreshMember reads these three columns from a data row, and
 * UpdateMember writes them back into a row array by column index. The navigation properties
 * resolve an ID into an object, first through the root's cache and then by loading a one-row
 * collection filtered on that ID. The setters store only the target's identification and then mark
 * the object changed. The object has no child collections and no lazily loaded members, so the
 * refresh, lazy-load and free hooks do nothing.
 */
using System;
using System.Data;

using AlnoLix.ServerAPI.Database;

using AlnoLix.Tools;
using AlnoLix.Tools.Trees;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{	
	/// <summary>
	/// This object represents the properties and methods of a ReportingAlias.
	/// </summary>
    public class ReportingAlias : DataObjectBase
	{
		#region Definitions
		internal const string CLASSNAME = "ReportingAlias";
		internal const string OBJECT_TYPE = "ReportingAlias";   // type name for tables in T-SQL
		internal const bool OBJECTGROUP_SSO = false;
		
		// member names
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECTALIAS = "IDProjectAlias";
		internal const string MEMBER_IDREPORTING = "IDReporting";

		// member values
		private Guid m_ID;
		private Guid m_IDProjectAlias;
		private Guid m_IDReporting;
		#endregion

		#region Methods
		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}
		
		public static string Property_IDProjectAlias
		{
			get { return MEMBER_IDPROJECTALIAS; }
		}
		
		public static string Property_IDReporting
		{
			get { return MEMBER_IDREPORTING; }
		}
		
		/// <summary>
		/// The member names here match the columns that RefreshMember reads and UpdateMember
		/// writes.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection {
				MEMBER_ID,
				MEMBER_IDPROJECTALIAS,
				MEMBER_IDREPORTING
			};
		}

		protected internal ReportingAlias(DataCollectionBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{	
			
		}
	
		// Overrides

		public override Guid Identification() { return m_ID; }
		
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
			return ReportingAlias.OBJECTGROUP_SSO;
		}
		
				
		internal override bool MultipleParentType()
		{
			return true;
		}
		
		
		public override string IdentificationName() { return String.Empty; }
		public override string ObjectType() { return ReportingAlias.OBJECT_TYPE; }
		public static string ObjectName() { return ReportingAlias.OBJECT_TYPE; }

		protected override void RefreshCollections()
		{
			if(this.ID==Guid.Empty)
			{
				//collections are empty
				return;
			}
			
			//no collections
		}
		
		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// The link IDs are reset after the base reset, while m_ID is left as it was.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProjectAlias = Guid.Empty;
			m_IDReporting = Guid.Empty;
			
		}
		
		internal override bool SupportLazyLoading() { return false; }
 
		/// <summary>
		/// Each value is turned into a string before conversion, so both Guid and text columns are
		/// accepted.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDProjectAlias = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTALIAS].ToString());
			m_IDReporting = DWConvertion.ToGuid(dr[MEMBER_IDREPORTING].ToString());

		}

        /// <summary>
        /// Each value goes into the slot of its column name in dt.
        /// </summary>
        protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTALIAS)] = m_IDProjectAlias;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTING)] = m_IDReporting;
		}


		protected override void UpdateMemberFinished()
		{

		}

		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if(IsValid)
			{
				
			}
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}



#region replication

		/// <summary>
		/// Only a valid object that is checked out or new is written. The result is false only when
		/// Update reports failure, and true in every other case.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{

			if(IsValid)
			{
				if(IsCheckedout || IsNew)
				{
					if(!Update(throwException))
					{
						return false;
					}
				}
			}

			return true;
		}
#endregion //replication
		#endregion
		
		#region Properties
		
		public System.Guid ID { get { return m_ID; } }
	    
		/// <summary>
		/// Calls OnAccess before returning, unlike the ID properties, which read the fields
		/// directly.
		/// </summary>
		public ReportingAliass Parent
		{
		    get
		    {
				OnAccess();
				return (ReportingAliass)m_Parent;
		    }
		}

	    /// <summary>
	    /// Every read asks the factory for a history collection, so each access builds a new
	    /// collection.
	    /// </summary>
	    public ReportingAliasHistories History
	    {
	        get
	        {
			    return this.Root().Factory.CreateReportingAliasHistories(this.Root(),this);
	        }
	    }
	    	    
		public System.Guid ProjectAliasID
		{
			get
			{
		   		return m_IDProjectAlias;
			}
			internal set
			{
				m_IDProjectAlias = value;
			}
		}
	    
	    
		/// <summary>
		/// An empty ID throws. A cached object of another type is ignored and the alias is loaded
		/// through a collection filtered on the upper-cased ID.
		/// </summary>
		public ProjectAlias ProjectAlias
		{
		    get
		    {
				if (m_IDProjectAlias==Guid.Empty) { throw new EmptyMemberPropertyException(ObjectType(),Identification(),"ProjectAlias"); }
				
				ITreeBase o = this.Root().Cache.GetObject(m_IDProjectAlias);
				if (o is ProjectAlias) {return (ProjectAlias)o;}

				ProjectAliass list = this.Root().Factory.CreateProjectAliass(null, this.IsReadOnly);
				list.Init(DataObjectBase.WC_PREFIX + MEMBER_ID + "='"+m_IDProjectAlias.ToString().ToUpper()+"'");
				return list[m_IDProjectAlias];
				
		    }
		    // When CanChange(true) is false, nothing is assigned. A null value or a value from
		    // another root throws before SetChanged runs.
		    set
		    {
				if (this.Root().AllowSetterToRefreshMember) { OnAccess(); }

				if(CanChange(true)) 
				{ 
					if (value!=null)
					{
						if (this.Root()==value.Root())
						{
						 	m_IDProjectAlias = value.Identification();				
						}
						else {throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,ObjectType(),this.Root().CosID, value.Root().CosID);}
					}
					else {throw new DWCoreEmptyArgumentException("ProjectAlias");}
						
					SetChanged();
				}
				
		    }
		}
		public System.Guid ReportingID
		{
			get
			{
		   		return m_IDReporting;
			}
			internal set
			{
				m_IDReporting = value;
			}
		}
	    
	    
		/// <summary>
		/// Resolves the same way as ProjectAlias: an empty ID throws, a cached Reporting is
		/// returned, and otherwise a one-row filtered collection is loaded.
		/// </summary>
		public Reporting Reporting
		{
		    get
		    {
				if (m_IDReporting==Guid.Empty) { throw new EmptyMemberPropertyException(ObjectType(),Identification(),"Reporting"); }
				
				ITreeBase o = this.Root().Cache.GetObject(m_IDReporting);
				if (o is Reporting) {return (Reporting)o;}

				Reportings list = this.Root().Factory.CreateReportings(null, this.IsReadOnly);
				list.Init(DataObjectBase.WC_PREFIX + MEMBER_ID + "='"+m_IDReporting.ToString().ToUpper()+"'");
				return list[m_IDReporting];
				
		    }
		    // Assigns only the target's Guid, and only when both objects share one root, and then
		    // marks this object changed.
		    set
		    {
				if (this.Root().AllowSetterToRefreshMember) { OnAccess(); }

				if(CanChange(true)) 
				{ 
					if (value!=null)
					{
						if (this.Root()==value.Root())
						{
						 	m_IDReporting = value.Identification();				
						}
						else {throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,ObjectType(),this.Root().CosID, value.Root().CosID);}
					}
					else {throw new DWCoreEmptyArgumentException("Reporting");}
						
					SetChanged();
				}
				
		    }
		}

		#endregion


	}
}

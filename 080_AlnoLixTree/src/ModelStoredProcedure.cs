/*
 * Represents one stored-procedure record of a model as a tree data object. RefreshMember copies a
 * database row into the private fields, the public properties read them after OnAccess and write
 * them through CanChange and SetChanged, and UpdateMember writes them back into a row array,
 * turning empty statement IDs into DBNull. Related objects (the owning Model and the two
 * ProjectCommand statements) are held only as Guids and resolved on each read, first from the Root
 * cache and otherwise by loading a one-row collection. The parameter collection is built lazily on
 * first access and is refreshed, unloaded and updated recursively through the base-class
 * overrides.
 */
using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.ProceduralLanguage;



namespace AlnoLix.Tree
{
	public class ModelStoredProcedure : DataObjectBase
	{
		internal const  string	CLASSNAME	= "ModelStoredProcedure";
		internal const	string	OBJECT_TYPE = "ModelStoredProcedure";
		internal const	bool	OBJECTGROUP_SSO = false;

		/// <summary>
		/// Column names used by DataMembers, RefreshMember and UpdateMember alike, so each must
		/// match a column of the underlying table.
		/// </summary>
		internal const	string	MEMBER_ID	= "ID";
		internal const	string	MEMBER_IDMODEL = "IDModel";
		internal const	string	MEMBER_NAME = "Name";
		internal const	string	MEMBER_DESCRIPTION = "Description";
		internal const	string	MEMBER_IDSTATEMENT = "IDStatement";
		internal const	string	MEMBER_IDPROTOCOLSTATEMENT = "IDProtocolStatement";

		#region properties
		/// <summary>
		/// The Property_ getters expose the internal column-name constants to outside callers
		/// without making the constants public.
		/// </summary>
		public static string Property_ID
		{
			get
			{
				return MEMBER_ID;
			}
		}
		public static string Property_IDModel
		{
			get
			{
				return MEMBER_IDMODEL;
			}
		}
		public static string Property_Name
		{
			get
			{
				return MEMBER_NAME;
			}
		}
		public static string Property_Description
		{
			get
			{
				return MEMBER_DESCRIPTION;
			}
		}
		public static string Property_IDStatement
		{
			get
			{
				return MEMBER_IDSTATEMENT;
			}
		}
		public static string Property_IDProtocolStatement
		{
			get
			{
				return MEMBER_IDPROTOCOLSTATEMENT;
			}
		}

		#endregion

		/// <summary>
		/// Returns a new collection of the six column names on each call, in the same order as the
		/// constants above.
		/// </summary>
		internal override StringCollection DataMembers()
        {
			return new StringCollection  {MEMBER_ID,MEMBER_IDMODEL,MEMBER_NAME,MEMBER_DESCRIPTION,MEMBER_IDSTATEMENT,MEMBER_IDPROTOCOLSTATEMENT};
        }

		private         System.Guid                   m_ID;
		private         System.Guid                   m_IDModel;
		/// <summary>
		/// Starts as an empty string and Clear resets it to empty, so Name and IdentificationName
		/// give an empty string rather than null until a row is loaded.
		/// </summary>
		private         string                   m_Name = string.Empty;
		private         string                   m_Description;
		private         System.Guid                   m_IDStatement;
		private         System.Guid                   m_IDProtocolStatement;
	    /// <summary>
	    /// Stays null until ModelStoredProcedureParameters is first read with a non-empty ID; Clear
	    /// sets it back to null so the next read rebuilds it.
	    /// </summary>
	    private ModelStoredProcedureParameters  m_ModelStoredProcedureParameters;


		protected internal ModelStoredProcedure(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly) {}


        // Identification
        public override System.Guid Identification() 
        {                 
            return m_ID;
        }


        // Identification
        internal override void Identification(System.Guid ID)
        {
            m_ID = ID;
        }


        // Identification column name for TableCollection
        internal override string IdentificationColumn() 
        {                  
            return MEMBER_ID;
        }

		// property, wo die Mglk von SSO unterstuetzt werden soll
		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}

		// Da ModelStoredProcedures mehrere Parent-Typen kennen muessen (Project, Model)
		internal override bool MultipleParentType()
		{
			return true;
		}

		// get identification name
        public override string IdentificationName()
        {
            OnAccess();
            return m_Name;
        }



        // type name of this object
		public override String ObjectType()
		{
			return OBJECT_TYPE;
		}

        // name of this object
        public static String ObjectName()
        {
            return OBJECT_TYPE;
        }



        // refresh all lazy loads
        protected override void RefreshCollections()
        {
            // An object without an ID has nothing to reload; otherwise only a parameter collection
            // that was already built is forced to refresh, and one never built stays unbuilt.
            if(ID == System.Guid.Empty) { return; }

            if (m_ModelStoredProcedureParameters != null) { m_ModelStoredProcedureParameters.ForceRefresh(); }
        }



		// check if it is allowed to modify the name
        protected override bool MakeNameUnique()
        {
            return false;
        }



		// clear member
		protected internal override void Clear()
        {
			// Base state is cleared first, then every field except m_ID, so the object keeps its
			// identity; dropping the parameter collection forces a fresh load on its next access.
			base.Clear();

			m_IDModel = System.Guid.Empty;
			m_Name = String.Empty;
			m_Description = null;
			m_IDStatement = System.Guid.Empty;
			m_IDProtocolStatement = System.Guid.Empty;
			m_ModelStoredProcedureParameters = null;
        }


		// returns true if the object supports lazy loading, false otherwise
		internal override bool SupportLazyLoading()
		{
			return false;
		}


		
		// refresh members with datarow which has been previously loaded
        internal override void RefreshMember(DataRow dr)
        {
			// Name is cast directly, so the row must carry a non-null name; Description and both
			// statement IDs map DBNull to null or Guid.Empty, the same sentinel UpdateMember turns
			// back into DBNull.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDModel = DWConvertion.ToGuid(dr[MEMBER_IDMODEL].ToString());
			m_Name  = (string)dr[MEMBER_NAME];
			if(!(dr[MEMBER_DESCRIPTION] is System.DBNull)) { m_Description  = (string)dr[MEMBER_DESCRIPTION]; } else { m_Description = null ;}
			if(!(dr[MEMBER_IDSTATEMENT] is System.DBNull)) { m_IDStatement  = DWConvertion.ToGuid(dr[MEMBER_IDSTATEMENT].ToString()); } else { m_IDStatement = System.Guid.Empty ;}
			if(!(dr[MEMBER_IDPROTOCOLSTATEMENT] is System.DBNull)) { m_IDProtocolStatement  = DWConvertion.ToGuid(dr[MEMBER_IDPROTOCOLSTATEMENT].ToString()); } else { m_IDProtocolStatement = System.Guid.Empty ;}
        }

        
        // update changed data to database
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            // Each value is placed by looking up its column index in dt, so the physical column
            // order of the table does not matter.
            arr[dt.Columns.IndexOf(MEMBER_ID)]           = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDMODEL)] = m_IDModel;
            arr[dt.Columns.IndexOf(MEMBER_NAME)]         = m_Name;
            arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)]  = m_Description;
			// An empty statement Guid is written as DBNull, mirroring RefreshMember, so a cleared
			// Statement or ProtocolStatement round-trips as a NULL column.
			if(m_IDStatement == System.Guid.Empty) { arr[dt.Columns.IndexOf(MEMBER_IDSTATEMENT)]  = System.DBNull.Value; } else { arr[dt.Columns.IndexOf(MEMBER_IDSTATEMENT)]  = m_IDStatement; }
			if(m_IDProtocolStatement == System.Guid.Empty) { arr[dt.Columns.IndexOf(MEMBER_IDPROTOCOLSTATEMENT)]  = System.DBNull.Value; } else { arr[dt.Columns.IndexOf(MEMBER_IDPROTOCOLSTATEMENT)]  = m_IDProtocolStatement; }
        }

        
        // all updates are finished
        protected override void UpdateMemberFinished()
        {
        }



		// loads masters or slaves according to lazy load settings in DataRow
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			bool valid = IsValid;
		}



		// frees all lazy loaded properties, if they are empty, but won't set references to null
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{

			// free properties in master object, if they are loaded
            if (recursive)
            {
                if (m_ModelStoredProcedureParameters != null) { m_ModelStoredProcedureParameters.UnloadLazyProperties(recursive); }
            }
        }



		// wenn recursive, dann auch die lazy geholten Collections in diesem Objekt zum update bringen
		// die Logik macht aber wohl mehr Sinn in der DataCollectionBase
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// An invalid object is skipped and reported as success; a valid one writes itself only
			// when checked out or new, and returns false at the first failed update so the
			// children are not updated after the master fails.
			if(IsValid)
			{
				if(IsCheckedout || IsNew)
				{
					// Master updaten
					if(!Update(throwException)) { return false; }
				}

				// Children are updated only when recursive is set and the parameter collection has
				// actually been loaded.
				if(recursive)
				{
					// lazy update or delete detailmember, in case they were lazy loaded
					if((m_ModelStoredProcedureParameters != null) && (!m_ModelStoredProcedureParameters.UpdateChilds(recursive, throwException))) { return false; }
				}
			}
			return true;
		}

        // ID
        public System.Guid ID
        {
            get 
            {
                return m_ID;
            }
        }

        // Container Model
        public ModelStoredProcedures Parent
        {
            get
            {
                OnAccess();
                return (ModelStoredProcedures)m_Parent;
            }
        }



		#region History
        // History


        // History Objects
        public ModelStoredProcedureHistories History
        {
            get
            {
                // Builds a new histories object through the factory on every read rather than
                // caching it.
                return Root().Factory.CreateModelStoredProcedureHistories(Root(), this);
			}
		}
		#endregion 



		// IDModel
        public System.Guid IDModel
        {
            get 
			{
				OnAccess();
				return m_IDModel;
			}

            set 
            {
				// OnAccess runs first only when the Root allows setters to refresh, so the object
				// is brought up to date before it changes; CanChange(true) then decides whether
				// the write happens, and SetChanged marks it for the next update.
				if(Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if(CanChange(true))
				{
                m_IDModel = value;
                SetChanged();
            }
			}
        }



		// Model object
        public   Model Model
        {
            get
            {
                OnAccess();
                // Resolution order is the Root cache first, then a Models collection filtered by
                // this ID; an empty IDModel yields null, and a cached object of another type falls
                // through to the database lookup.
                if(m_IDModel != System.Guid.Empty)
                {                
                    ITreeBase obj = Root().Cache.GetObject(m_IDModel);
                    if( obj is Model ) 
                    {
                        return (Model) obj;
                    }
                    else
                    {
                        // The Guid indexer on the fresh collection returns null for a missing row,
                        // or throws when the Root's IndexerThrowsException is set.
                        Models coll = Root().Factory.CreateModels(null, IsReadOnly);
                        coll.Init(WC_PREFIX + "ID='" + m_IDModel.ToString().ToUpper() + "'");
                        return coll[m_IDModel];
                    }
                }
                else 
                    return null;
            }
        }

		// Name
        public String Name
        {
            get 
			{
				OnAccess();
				return m_Name;
			}

            // Same guarded write as the IDModel setter.
            set 
            {
				if(Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if(CanChange(true))
				{
                m_Name = value;
                SetChanged();
            }
			}
        }

		// Description
        public String Description
        {
            get 
			{
				OnAccess();
				return m_Description;
			}

            set 
            {
				if(Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if(CanChange(true))
				{
                m_Description = value;
                SetChanged();
            }
			}
        }

		// IDStatement
        public System.Guid StatementID
        {
            get
            {
				return m_IDStatement;
			}
			// The internal setter bypasses CanChange and SetChanged, so it changes the field
			// without marking the object as changed.
			internal set
			{
                m_IDStatement = value;
			}
        }


		// Statement
        public ProjectCommand Statement
        {
			get
			{
				OnAccess();
				if(m_IDStatement != System.Guid.Empty)
				{                
				ITreeBase obj = Root().Cache.GetObject(m_IDStatement);
				if( obj is ProjectCommand )
                    {
					return (ProjectCommand) obj;
				}
					else
					{
						ProjectCommands coll = Root().Factory.CreateProjectCommands(null,IsReadOnly);
						coll.Init(WC_PREFIX + "ID='" + m_IDStatement.ToString().ToUpper() + "'");
						return coll[m_IDStatement];
					}
				}
				else 
					return null;
			}
			set 
			{
				if(Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if(CanChange(true))
				{
					if(value != null) 
					{ 
						// A command from another Root is not linked: the ID becomes Guid.Empty
						// exactly as when null is assigned, and SetChanged still runs in every
						// branch.
						if (Root() == value.Root())
						{
							m_IDStatement = value.Identification(); 	
						}
						else
						{
							m_IDStatement = System.Guid.Empty; 							
						}
					} 
					else 
					{ 
						m_IDStatement = System.Guid.Empty; 
					}

					SetChanged();
				}
			}
        }

		// IDProtocolStatement
        public System.Guid ProtocolStatementID
        {
            get
            {
				return m_IDProtocolStatement;
			}
			internal set
			{
                m_IDProtocolStatement = value;
			}
        }


		// ProtocolStatement
        public ProjectCommand ProtocolStatement
        {
			// Resolves and assigns exactly like Statement, but through m_IDProtocolStatement.
			get
			{
				OnAccess();
				if(m_IDProtocolStatement != System.Guid.Empty)
				{                
				ITreeBase obj = Root().Cache.GetObject(m_IDProtocolStatement);
				if( obj is ProjectCommand )
                    {
					return (ProjectCommand) obj;
				}
					else
					{
						ProjectCommands coll = Root().Factory.CreateProjectCommands(null,IsReadOnly);
						coll.Init(WC_PREFIX + "ID='" + m_IDProtocolStatement.ToString().ToUpper() + "'");
						return coll[m_IDProtocolStatement];
					}
				}
				else 
					return null;
			}
			set 
			{
				if(Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if(CanChange(true))
				{
					if(value != null) 
					{ 
						if (Root() == value.Root())
						{
							m_IDProtocolStatement = value.Identification(); 	
						}
						else
						{
							m_IDProtocolStatement = System.Guid.Empty; 							
						}
					} 
					else 
					{ 
						m_IDProtocolStatement = System.Guid.Empty; 
					}

					SetChanged();
				}
			}
        }

        // ModelStoredProcedureParameters Collection
        public ModelStoredProcedureParameters ModelStoredProcedureParameters
        {
            get
            {
                // The collection is created only once the object has an ID, so before that the
                // getter returns null; it is filtered by IDModelStoredProcedure, and !IsNew is
                // passed to Init as its second argument.
                if(m_ModelStoredProcedureParameters == null && Identification() != System.Guid.Empty)
                {
                    m_ModelStoredProcedureParameters = Root().Factory.CreateModelStoredProcedureParameters(this, IsReadOnly);
                    m_ModelStoredProcedureParameters.Init(WC_PREFIX + "IDModelStoredProcedure='" + Identification().ToString().ToUpper() + "'", !IsNew);
                }
                return m_ModelStoredProcedureParameters;
            }
        }
	}
}

using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.Tree;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;

namespace AlnoLix.Tree
{
	/// <summary>
	///	Represents a concrete <see cref="ModelSubcube"/> object of type ModelSubcube.
	/// </summary>
	/// <remarks>
	/// This class represents a row in the table ModelSubcube. 
	/// </remarks>
	public class ModelSubcube : DataObjectBase
	{
		#region constant and constructor
		//Class consts
		internal const string CLASSNAME = "ModelSubcube";
		internal const string OBJECT_TYPE = "ModelSubcube";
		internal const bool OBJECTGROUP_SSO = false;
		//Member consts
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODELCUBE = "IDModelCube";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_USEZEROOUT = "UseZeroOut";
		internal const string MEMBER_FACTFILL = "FactFill";
		internal const string MEMBER_DEFINITION = "Definition";
		internal const string MEMBER_FILLCHECK = "FillCheck";

		//member variables (for String, Int and Double): not trimmed and not truncated
		private Guid m_ID = Guid.Empty;
		private Guid m_IDModelCube = Guid.Empty;
		private string m_Name = string.Empty; //AFFECTS IDENTIFICATION_NAME
		private string m_Description = null;
		private bool m_UseZeroOut = false;
		private bool m_FactFill = false;
		private string m_Definition = null;
		private bool m_Lazy_Definition = false;
		private bool m_Changed_Definition = false;
		private bool m_FillCheck = false;
		//Child Collections
		private ModelSubcubeSteps m_ModelSubcubeSteps = null;

		///<summary>
		/// Member name for ID 
		/// </summary>
		public static string Property_ID{ get{ return MEMBER_ID;} }
		///<summary>
		/// Member name for IDModelCube 
		/// </summary>
		public static string Property_IDModelCube{ get{ return MEMBER_IDMODELCUBE;} }
		///<summary>
		/// Member name for Name 
		/// </summary>
		public static string Property_Name{ get{ return MEMBER_NAME;} }
		///<summary>
		/// Member name for Description 
		/// </summary>
		public static string Property_Description{ get{ return MEMBER_DESCRIPTION;} }
		///<summary>
		/// Member name for UseZeroOut 
		/// </summary>
		public static string Property_UseZeroOut{ get{ return MEMBER_USEZEROOUT;} }
		///<summary>
		/// Member name for FactFill 
		/// </summary>
		public static string Property_FactFill{ get{ return MEMBER_FACTFILL;} }
		///<summary>
		/// Member name for Definition 
		/// </summary>
		public static string Property_Definition{ get{ return MEMBER_DEFINITION;} }
		///<summary>
		/// Member name for FillCheck 
		/// </summary>
		public static string Property_FillCheck{ get{ return MEMBER_FILLCHECK;} }

		/// <summary>
		/// The order matches the column order the persistence layer reads and writes, so new
		/// members go at the end in the same position as their column.
		/// </summary>
		internal override StringCollection DataMembers()
		{ 
			return new StringCollection()
					   {
					   MEMBER_ID, //1
					   MEMBER_IDMODELCUBE, //2
					   MEMBER_NAME, //3
					   MEMBER_DESCRIPTION, //4
						MEMBER_USEZEROOUT, //5
					   MEMBER_FACTFILL, //6
					   MEMBER_DEFINITION, //7
					   MEMBER_FILLCHECK //8
					   }; 

		}

		protected internal ModelSubcube( DataCollectionBase Parent, bool ReadOnly ):base(Parent, ReadOnly)
		{		}
		#endregion
		#region IdentificationMethods
		/// <summary>
		///	Returns the <see cref="Guid"/> for this <see cref="ModelSubcube"/>
		/// </summary>
		/// <returns><see cref="MEMBER_ID"/> Member type <see cref="Guid"/> Value</returns>
		public override Guid Identification(){ return m_ID; }
		internal override void Identification(Guid ID){ m_ID = ID; }
		internal override string IdentificationColumn(){ return MEMBER_ID; }
		/// <summary>
		/// Returns IsSso property
		/// </summary>
		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}
		/// <summary>
		/// Indicates if Object's parent can be different. if true, it can trow a CosIDMismatchException
		/// </summary>
		/// <returns></returns>
		internal override bool MultipleParentType()
		{
			return true; 
		}
		/// <summary>
		/// Returns the Business Object typed property 
		/// </summary>
		/// <returns></returns>
		public override string IdentificationName()
		{
			OnAccess();return m_Name;
		}
		#endregion
		#region IObject stuff
		///<summary>
		///</summary>
		/// <returns>A internal ObjectName value of this object</returns>
		public override string ObjectType()
		{
			return CLASSNAME;
		}
		/// <summary>
		///	Return the type of this concrete object. 
		/// </summary>
		public static string ObjectName()
		{
			return CLASSNAME; 
		}
		#endregion
		#region Memory  Management
		///<summary>
		/// Refreshes child collections createds thru properties. 
		///See <see cref="DataCollectionBase.ForceRefresh()"/> for more info on this remarks.
		/// </summary>
		protected override void RefreshCollections()
		{ 
			if (ID == Guid.Empty ) { return; }
			if (m_ModelSubcubeSteps != null) { m_ModelSubcubeSteps.ForceRefresh(); } 
		}
		/// <summary>
		/// Return flase for no name checking or uniqueness enforcement.
		/// </summary>
		/// <returns></returns>
		protected override bool MakeNameUnique()
		{
			return false;
		}
		/// <summary>
		/// Reinitializes the members of this instance
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
       	    m_IDModelCube = Guid.Empty;
            m_Name = string.Empty;
            m_Description = null;
            m_UseZeroOut = false;
            m_FactFill = false;
            m_Definition = null;
            m_FillCheck = false;
            m_ModelSubcubeSteps = null;
		}
		/// <summary>
		/// Indicates if the current implementation of <see cref="DataObjectBase"/> supports lazy loading mecanism
		/// </summary>
		/// <returns></returns>
		internal override bool SupportLazyLoading()
		{
			return true		;
		}
		/// <summary>
		/// For persistence purpose only.
		/// Do not call this otherwise side effects may occur. 
		/// Refreshes the member variables from the DataRow. 
		/// </summary>
		/// <param name="dr">The <see cref="DataRow"/> to be get the members from</param>
		internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString()); //2
            m_IDModelCube = DWConvertion.ToGuid(dr[MEMBER_IDMODELCUBE].ToString()); //3
            // Name is cast directly, so a DBNull in this column throws; Description below is the
            // only nullable string read here.
            m_Name = (string)dr[MEMBER_NAME]; //4
            if( dr[MEMBER_DESCRIPTION] is DBNull ) { m_Description = null; } else { m_Description = (string)dr[MEMBER_DESCRIPTION]; }  //5
            m_UseZeroOut = DWConvertion.ToBoolean(dr[MEMBER_USEZEROOUT]); //6
            m_FactFill = DWConvertion.ToBoolean(dr[MEMBER_FACTFILL]); //7
            // Definition is not read here; it is lazy and loaded by LoadLazy, so a refresh leaves
            // any loaded Definition untouched.
            m_FillCheck = DWConvertion.ToBoolean(dr[MEMBER_FILLCHECK]); //9

		}
		/// <summary>
		/// For persistence purpose only.
		/// Updates the the DataRow to Save changes in the database. 
		/// Only the Created, Modified and Removed methods should call this method. 
		/// </summary>
		/// <param name="dt">The Modified DataTable</param>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            //lazy
            if( ! LazyLoaded() )
            {
               LoadLazyProperties(true);
            }
            arr[dt.Columns.IndexOf(ModelSubcube.MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(ModelSubcube.MEMBER_IDMODELCUBE)] = m_IDModelCube;
            arr[dt.Columns.IndexOf(ModelSubcube.MEMBER_NAME)] = m_Name;
            arr[dt.Columns.IndexOf(ModelSubcube.MEMBER_DESCRIPTION)] = m_Description;
            arr[dt.Columns.IndexOf(ModelSubcube.MEMBER_USEZEROOUT)] = m_UseZeroOut;
            arr[dt.Columns.IndexOf(ModelSubcube.MEMBER_FACTFILL)] = m_FactFill;
            arr[dt.Columns.IndexOf(ModelSubcube.MEMBER_DEFINITION)] = m_Definition;
            arr[dt.Columns.IndexOf(ModelSubcube.MEMBER_FILLCHECK)] = m_FillCheck;
		}
		/// <summary>
		/// Finishes the Update session 
		/// Call for any update chield implementation jobs, if necessary
		/// </summary>
		protected override void UpdateMemberFinished()
        {
             // Clears the dirty flag only after the row is written, so FreeUnchangedLazyProperties
             // may now drop Definition again.
             m_Changed_Definition = false;
		}
		/// <summary>
		/// Call for any lazy load jobs, if necessary
		/// </summary>
		/// <param name="refresh">Indicates if the member variables's content should be refreshed or kept the same</param>
		/// <param name="dr">The <see cref="ModelSubcube"/> Definition<see cref="DataRow"/> to be get the values from</param>
		protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if( IsValid )
            {
                // Here m_Lazy_Definition true means the value is held in memory; a held value is
                // only overwritten when refresh is requested and it holds no unsaved change.
                if( ! m_Lazy_Definition ||
            	    m_Lazy_Definition && refresh == true && !m_Changed_Definition )
			    {
                    if( dr[MEMBER_DEFINITION] is DBNull ) { m_Definition = null; } else { m_Definition = (string)dr[MEMBER_DEFINITION]; } 
                	// Marks the value as held and unchanged so it can later be freed and reloaded
                	// without loss.
                	m_Lazy_Definition = true;
                	m_Changed_Definition = false;
			    }
            }	
		}
		/// <summary>
		/// Overriden by the user to free lazy properties that have not changed. <see cref="UnloadLazyProperties"/>
		/// </summary>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			// Only an unchanged Definition is dropped; a pending edit stays in memory until it is
			// saved.
			if( m_Lazy_Definition && !m_Changed_Definition )
			{
				m_Lazy_Definition = false; 
				m_Definition = null;
			}
			if( recursive )
			{
                if (m_ModelSubcubeSteps != null) 
                {
                	m_ModelSubcubeSteps.UnloadLazyProperties(recursive);
                }
			}
		}
		/// <summary>
		/// Update this obj with it's childs.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
            if( IsValid )
            {
                // Only checked-out or new objects are written; children are still visited so their
                // own edits are saved.
                if (IsCheckedout || IsNew)
                {
                    if (!Update(throwException))
                    {
                        return false;
                    }
                }
			    if ( recursive )
			    {
				    if (m_ModelSubcubeSteps != null && ! m_ModelSubcubeSteps.UpdateChilds(recursive, throwException) )
					    return false;
			    }
            }
			return true;
		}

		#endregion
		#region IModelSubcube Members

        /// <summary>
        /// Returns the Guid identification of this instance
        /// </summary>
        public Guid ID
        {
            get
            {
                return m_ID;
            }
        }


        /// <summary>
        /// See <see cref="ModelSubcubes"/> for more info.
        /// </summary>
        public ModelSubcubes Parent
        {
            get
            {
                OnAccess(); return (ModelSubcubes)m_Parent;
            } 
        }


        /// <summary>
		/// Returns the <see cref="ModelSubcubeHistories"/> for this <see cref="ModelSubcube"/>
        /// </summary>
        public ModelSubcubeHistories History
        {
            get
            {
				// A new history collection is built on every access, so callers should keep the
				// result rather than read the property repeatedly.
				return Root().Factory.CreateModelSubcubeHistories(Root(), this);
            }
        }


        /// <summary>
        /// Gets/Sets the Member Property. 
		///<p>Returns the <see cref="Guid"/> value of the member property of the object.
		///</p>
		///<p>Sets the <see cref="Guid"/> value of the member property of the object.
		///</p>
        /// </summary>
        public Guid IDModelCube
        {
            get
            {
            OnAccess();
                return m_IDModelCube;
            }
            set
            {
            if( Root().AllowSetterToRefreshMember ) { OnAccess(); }
                 if( CanChange( true ) )
                 {
                    m_IDModelCube = value;
                    SetChanged();
                 }
            }
        }


        public ModelCube ModelCube 
        {
            get
            {
            	// An empty IDModelCube yields null rather than an exception, unlike the role and
            	// permission lookups.
            	if(m_IDModelCube != Guid.Empty)
				{
					// The cache is tried first; only a miss costs a database query for the single
					// cube.
					ITreeBase obj = Root().Cache.GetObject(m_IDModelCube);
					if(obj is ModelCube)
					{
						return (ModelCube)obj;
					}else
					{
					ModelCubes col = Root().Factory.CreateModelCubes(null, IsReadOnly);
					col.Init( WC_PREFIX+"ID='"+m_IDModelCube.ToString().ToUpper()+"'" );
					return col[m_IDModelCube];
					}
				}
				return null;
            }
        }


        /// <summary>
        /// Gets/Sets the Member Property. 
		///<p>Returns the <see cref="string"/> value of the member property of the object.
		///</p>
		///<p>Sets the <see cref="string"/> value of the member property of the object.
		///</p>
        /// </summary>
        public string Name
        {
            get
            {
            OnAccess();
                return m_Name;
            }
            set
            {
            if( Root().AllowSetterToRefreshMember ) { OnAccess(); }
                 if( CanChange( true ) )
                 {
                    m_Name = value;
                    SetChanged();
                 }
            }
        }


        /// <summary>
        /// Gets/Sets the Member Property. 
		///<p>Returns the <see cref="string"/> value of the member property of the object.
		///</p>
		///<p>Sets the <see cref="string"/> value of the member property of the object.
		///</p>
        /// </summary>
        public string Description
        {
            get
            {
            OnAccess();
                return m_Description;
            }
            set
            {
            if( Root().AllowSetterToRefreshMember ) { OnAccess(); }
                 if( CanChange( true ) )
                 {
                    m_Description = value;
                    SetChanged();
                 }
            }
        }


        /// <summary>
        /// Gets/Sets the Member Property. 
		///<p>Returns the <see cref="bool"/> value of the member property of the object.
		///</p>
		///<p>Sets the <see cref="bool"/> value of the member property of the object.
		///</p>
        /// </summary>
        public bool UseZeroOut
        {
            get
            {
            OnAccess();
                return m_UseZeroOut;
            }
            set
            {
            if( Root().AllowSetterToRefreshMember ) { OnAccess(); }
                 if( CanChange( true ) )
                 {
                    m_UseZeroOut = value;
                    SetChanged();
                 }
            }
        }


        /// <summary>
        /// Gets/Sets the Member Property. 
		///<p>Returns the <see cref="bool"/> value of the member property of the object.
		///</p>
		///<p>Sets the <see cref="bool"/> value of the member property of the object.
		///</p>
        /// </summary>
        public bool FactFill
        {
            get
            {
            OnAccess();
                return m_FactFill;
            }
            set
            {
            if( Root().AllowSetterToRefreshMember ) { OnAccess(); }
                 if( CanChange( true ) )
                 {
                    m_FactFill = value;
                    SetChanged();
                 }
            }
        }


        /// <summary>
        /// Gets/Sets the Member Property. 
		///<p>Returns the <see cref="string"/> value of the member property of the object.
		///</p>
		///<p>Sets the <see cref="string"/> value of the member property of the object.
		///</p>
        /// </summary>
        public string Definition
        {
            get
            {
            OnAccess();
            // Loads on first read only when the value is not held and the object has not loaded
            // its lazy set yet.
            if( ! m_Lazy_Definition && !LazyLoaded())
            {
               LoadLazyProperties(true);
            }
                return m_Definition;
            }
            set
            {
            if( Root().AllowSetterToRefreshMember ) { OnAccess(); }
                 if( CanChange( true ) )
                 {
                    m_Definition = value;
                    // Marking the value held and changed keeps it from being freed or overwritten
                    // by a refresh before it is saved.
                    m_Lazy_Definition = true;
                    m_Changed_Definition = true;
                    SetChanged();
                 }
            }
        }


        /// <summary>
        /// Gets/Sets the Member Property. 
		///<p>Returns the <see cref="bool"/> value of the member property of the object.
		///</p>
		///<p>Sets the <see cref="bool"/> value of the member property of the object.
		///</p>
        /// </summary>
        public bool FillCheck
        {
            get
            {
            OnAccess();
                return m_FillCheck;
            }
            set
            {
            if( Root().AllowSetterToRefreshMember ) { OnAccess(); }
                 if( CanChange( true ) )
                 {
                    m_FillCheck = value;
                    SetChanged();
                 }
            }
        }


        /// <summary>
        /// See <see cref="ModelSubcubeSteps"/> for more info
        /// </summary>
        public ModelSubcubeSteps ModelSubcubeSteps
        {
            get
            {
            	// The collection is created once and only after the object has an ID, because the
            	// filter is built from that ID; before that this returns null.
            	if( m_ModelSubcubeSteps == null && Identification() != Guid.Empty )
				{					
				m_ModelSubcubeSteps = Root().Factory.CreateModelSubcubeSteps( this, IsReadOnly );
				// IDs are compared in upper case, e.g. a lowercase Guid string becomes its
				// uppercase form in the filter; the load is skipped for new objects since nothing
				// is stored yet.
				m_ModelSubcubeSteps.Init(WC_PREFIX+"IDModelSubcube='"+Identification().ToString().ToUpper()+"'", !IsNew);
				}
            return m_ModelSubcubeSteps;
            }
        }


		#endregion
	}
}

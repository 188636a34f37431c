using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;

namespace AlnoLix.Tree {
	///**************************************************************************
	/// <summary>
	///   History Collection class for the <see cref="ModelStoredProcedureParameter"/> class.
	/// </summary>
	/// <list type="table">
	///	  <listheader>
	///	     <term></term>
	/// 	  <description></description>
	///	  </listheader>
	///   <item>
	///     <term>File</term>
	/// 	<description>ModelStoredProcedureParameterHistories.cs</description>
	///   </item>
	///   <item>
	///     <term>Classes</term>
	/// 	<description>ModelStoredProcedureParameterHistories, ModelStoredProcedureParameterHistories.ModelStoredProcedureParameterHistoriesEnumerator</description>
	///   </item>
	///   <item>
	///     <term>Base class</term>
	/// 	<description><see cref="DictionaryBase"/></description>
	///   </item>
	/// </list>
	///*************************************************************************/
	public class ModelStoredProcedureParameterHistories : DictionaryBase
	{
		///*********************************************************************
		/// <summary>
		///   Empty constructor, for a new instance of the ModelStoredProcedureParameterHistories class
		/// </summary>
		///*********************************************************************		
		internal ModelStoredProcedureParameterHistories()
		{
			// The collection stores itself as its dictionary, keyed by stamp version.
			m_diction = this;
		}		

    /// <summary>
    /// The containing dictionary
    /// </summary>
    private IDictionary m_diction;
    /// <summary>
    /// Reference to the Root object
    /// </summary>
    private Root m_Root;
    /// <summary>
    /// Reference to the Parent object
    /// </summary>
    private DataObjectBase m_Parent;

    /// <summary>
    /// Check if a history version is in the collection
    /// </summary>		
		public bool Contains (long key)
    {
      // Matches only if StampVersion boxes to the same type as the long key.
      return m_diction.Contains(key);      
    }
    
    ///*********************************************************************
		/// <summary>
		/// Does nothing; the loaded histories are kept
		/// </summary>
		///*********************************************************************
		public void Clear ()
		{
		}
    ///*********************************************************************
    /// <summary>
    /// The function implements lazy-evaluation of the expensive operation of
    /// selecting member from the database.
    /// </summary>
    /// <param name="root">Root object</param>
    /// <param name="Parent">Object whose history is loaded</param>
    ///*********************************************************************		
    public void Init (Root root, DataObjectBase Parent)
    {
      // The root is needed before loading, because the query goes through it.
      m_Root         = root;
      // For parented objects, the dao belongs to the parent
      if (Parent != null)
      {
        // A null parent keeps any earlier one; with none, GetMembers fails on m_Parent.
        m_Parent = Parent;
      }
      // Loads only while empty, so repeated Init calls do not query again.
      InitializeCollection ();
    }
    
    /// <summary>
    /// Loads the members if the collection is empty
    /// </summary>
    /// <returns>True if the members were loaded</returns>
    protected virtual bool InitializeCollection()
    {
      if (Count == 0)
      {
        GetMembers();
        return true;
      }
      return false;
    }
    
    ///*********************************************************************
    /// <summary>
    /// Execute the non-trivial retrieval operation in <see cref="InitializeCollection"/>
    /// </summary>
    ///*********************************************************************
    private void GetMembers()
    {
      try
      {
        // Selects by the parent's object type and its upper-cased Guid text.
        DataTable dt = m_Root.Data.SelectHistoryIDs (m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
        
        foreach (DataRow dr in dt.Rows)
        {
          ModelStoredProcedureParameterHistory obj = CreateMember (dr);
          if (obj != null)
          {
            // A duplicate stamp version throws in Add and stops the load partway.
            AddMemberToCollection (obj);
          }
        }
      }
      catch (Exception ex)
      {
        // All failures propagate to the caller of Init.
        throw ex;
      }
    }
    ///*********************************************************************
    /// <summary>
    /// Add object to dictionary
    /// </summary>
    /// <returns>Return value...</returns>
    /// <remarks>
    /// </remarks>
    ///*********************************************************************
    internal void AddMemberToCollection (ModelStoredProcedureParameterHistory Obj)
    {
      // The stamp version is the key; duplicates throw ArgumentException.
      m_diction.Add (Obj.StampVersion, Obj);
    }
 		
    ///*********************************************************************
    /// <summary>
    /// Indexer method for the collection.
    /// </summary>
    /// <returns>Retrieved object from the enumerator</returns>
    /// <remarks>Slow but should not be used very much.
    /// </remarks>
    ///*********************************************************************
    public ModelStoredProcedureParameterHistory this[int index]
    {
      get
      {
        // Linear search; beware of using it in for-loops and such.
        int count = -1;
        ModelStoredProcedureParameterHistory member = null;
        
        ModelStoredProcedureParameterHistoriesEnumerator enumerator = GetEnumerator();
        while (enumerator.MoveNext())
        {
          count++;
          member = enumerator.Current;
          if (count == index)
          {
            return member;
          }
        }
        // An out-of-range index gives null.
        return null;
      }
    }
    ///*********************************************************************
    /// <summary>
    /// Provide enumeration support for the collection, overiding the base
    /// class by returning a scftype filtered enumerator.
    /// </summary>
    /// <returns>An ModelStoredProcedureParameterHistories Enumerator</returns>
    ///*********************************************************************
    private new ModelStoredProcedureParameterHistoriesEnumerator GetEnumerator ()
    {
      return new ModelStoredProcedureParameterHistoriesEnumerator(base.GetEnumerator());
    }
    ///*********************************************************************
    /// <summary>
    /// Get the history with the given time stamp
    /// </summary>
    ///*********************************************************************
    public ModelStoredProcedureParameterHistory this[DateTime Index]
    {
      get
      {
        return TimeStamp(Index);
      }
    }

    ///*********************************************************************
    /// <summary>
    /// Just look for the member among the already available ones. The list-
    /// base will not be searched!
    /// </summary>
    /// <param name="key">This parameter ... (mandatory/optional)</param>
    /// <returns>Return value...</returns>
    /// <remarks>
    /// </remarks>
    ///*********************************************************************
    private ModelStoredProcedureParameterHistory TimeStamp (DateTime TimeStamp)
    {
      ModelStoredProcedureParameterHistory obj = null;
      ModelStoredProcedureParameterHistoriesEnumerator enu = this.GetEnumerator();
      while (enu.MoveNext())
      {
        obj = enu.Current;
        if (obj != null)
        {
          // Exact DateTime equality, including ticks; the first match is returned.
          if (obj.StampTime.Equals (TimeStamp))
          {
            return obj;
          }				  
        }
      }
      return null;
    }
    ///*********************************************************************
    /// <summary>
    /// Get the history with the given version
    /// </summary>
    /// <param name="key">This parameter ... (mandatory/optional)</param>
    /// <returns>Return value...</returns>
    /// <remarks>
    /// </remarks>
    ///*********************************************************************
    public ModelStoredProcedureParameterHistory GetHistoryByVersion(int Version)
    {
      ModelStoredProcedureParameterHistory obj = null;
      ModelStoredProcedureParameterHistoriesEnumerator enu = this.GetEnumerator();
      while (enu.MoveNext())
      {
        obj = enu.Current;
        // No null check here, unlike the timestamp search.
        if (obj.StampVersion == Version)
        {
          return obj;
        }				  
      }
      return null;
    }
		///*********************************************************************
		/// <summary>
		/// Factory-method for the base class.
		/// </summary>
		///*********************************************************************
		protected internal ModelStoredProcedureParameterHistory CreateMember (
		  DataRow dr)
		{
			ModelStoredProcedureParameterHistory child = m_Root.Factory.CreateModelStoredProcedureParameterHistory (m_Root, m_Parent);
			if (child != null)
			{
				// Only stamp data is read from the row here.
				child.RefreshStamp (dr);
		  }
			return child;
		}
		///*********************************************************************
		/// <summary>
		/// Internal class for enumeration support. Creates a instance of the
		/// ModelStoredProcedureParameterHistory class.
		/// </summary>
		///*********************************************************************
		public class ModelStoredProcedureParameterHistoriesEnumerator
		{
			///*********************************************************************
			/// <summary>
			/// Private member for the base enumerator
			/// </summary>
			///*********************************************************************
			private IEnumerator baseEnumerator;
			///*********************************************************************
			/// <summary>
			/// Constructor, an instance of the calling class is needed to set the 
			/// object as 'enumerated by'.
			/// </summary>
			///*********************************************************************
			public ModelStoredProcedureParameterHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			///*********************************************************************
			/// <summary>
			/// Provides the native enumerator method by encaposulation of the 
			/// base MoveNext()
			/// </summary>
			/// <returns>Return value...</returns>
			/// <remarks>
			/// </remarks>
			///*********************************************************************
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			///*********************************************************************
			/// <summary>
			/// Implements a type safe Current. 
			/// </summary>
			/// <returns>Return value...</returns>
			/// <remarks>
			/// </remarks>
			///*********************************************************************
			public ModelStoredProcedureParameterHistory Current
			{
				get
				{
					object current = baseEnumerator.Current;
					// Unwraps the entry value; a wrong type throws.
					return (ModelStoredProcedureParameterHistory ) ((DictionaryEntry) current).Value;
				}
			}
			///*********************************************************************
			/// <summary>
			/// Provides the native enumerator method by encaposulation of the 
			/// base Reset()
			/// </summary>
			/// <returns>Return value...</returns>
			/// <remarks>
			/// </remarks>
			///*********************************************************************
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
} // End namespace

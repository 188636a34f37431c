/*
 * Loads and serves the stored versions of a single SsoCustomUser parent, keyed by version number.
 * Init stores the parent and fills an empty collection from the rows that
 * Root.Data.SelectHistoryIDs returns. Each row becomes an SsoCustomUserHistory through
 * CreateMember and is added under its StampVersion. Item, ItemByTime and GetHistoryByVersion then
 * search the loaded members through a typed wrapper over the hashtable enumerator.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace FendeZo
{
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("cc80015b-a9b0-4a46-bb77-f9a5bb58eae1")]
	[ComVisible(true)]
    [Description("The history collection object for data type SsoCustomUser")]public class SsoCustomUserHistories : System.Collections.DictionaryBase
	{
	    private System.Collections.IDictionary m_diction;
	    private Root m_Root;
	    private DataObjectBase m_Parent;

	    internal SsoCustomUserHistories(Root root)
		{
			// Lets Add and Contains use the IDictionary members that DictionaryBase implements
			// over its own hashtable.
			m_diction=this;
			m_Root = root;
		}
		
		[DispId(50000)]
        [Description("Tests if the member with the long/Key key is contained in this collection.")]public bool Contains(long key)
        {
            // The range test has to come before the int cast. Without it, a key such as 4294967297
            // would wrap to 1 and could match version 1.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }
		[DispId(50001)]
        [Description("This method is empty and does nothing. It prevents from being executed.")]public void Clear()
        {
        }
	    [DispId(50002)]
        [Description("Init the collection with the object related to the parent only")]public void Init(DataObjectBase Parent)
		{
			try
			{
				// A null Parent keeps whatever parent an earlier Init set; GetMembers dereferences
				// that parent.
				if (Parent != null)
					m_Parent = Parent;	
				// Get Histories
				InitializeCollection();
			}
			catch(Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}
		
		protected virtual bool InitializeCollection() 
		{
		    // Returns true only when it actually queried the rows; an already filled collection is
		    // never reloaded.
		    if (Count != 0) return false;
		    GetMembers();
		    return true;
		}
		private void GetMembers()
		{
			try
			{
			    // Selects rows by the parent's object type and its upper-cased identification
			    // string.
			    DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
				foreach(DataRow dr in dt.Rows)
				{
				    SsoCustomUserHistory newMember = CreateMember(dr);
					if (newMember != null)
						AddMemberToCollection(newMember);
				}
			}
			catch(Exception ex)
			{
				throw ex;
			}
		}
		internal void AddMemberToCollection(SsoCustomUserHistory Obj)
		{
			// Key collisions on StampVersion throw here and end the load.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		[DispId(50010)]
        [Description("Returns a SsoCustomUserHistory by index. Returns null if no SsoCustomUserHistory with the given index was found.")]public SsoCustomUserHistory Item(int index)
		{
		    
			// Position follows the hashtable's enumeration order; an index past the last member,
			// or below zero, yields null.
			int RET = -1;
			SsoCustomUserHistory o = null;

		    SsoCustomUserHistoriesEnumerator enumer = GetEnumerator();
		    while (enumer.MoveNext())
			{
				RET ++;
				o = enumer.Current;
				if (RET == index)
					return o;
			}
			return null;
		}
		
		private SsoCustomUserHistoriesEnumerator GetEnumerator()
		{
		    return new SsoCustomUserHistoriesEnumerator(base.GetEnumerator());
		}

		public class SsoCustomUserHistoriesEnumerator
		{
		    System.Collections.IEnumerator baseEnumerator;
		                    
		    public SsoCustomUserHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
		    {
		        baseEnumerator = baseEnum;
		    }
		    public bool MoveNext()
		    {
		        return baseEnumerator.MoveNext();
		    }
		    public SsoCustomUserHistory Current
		    {
		        get
		        {
                    object o = baseEnumerator.Current;
                    // Unwraps the DictionaryEntry to its Value, which is the history object stored
                    // by AddMemberToCollection.
                    return ((SsoCustomUserHistory)((System.Collections.DictionaryEntry)o).Value);
		        }
		    }
		    public void Reset()
		    {
		        baseEnumerator.Reset();
		    }
		}
		
		[DispId(50011)]
        [Description("Returns a SsoCustomUserHistory by time stamp.Returns null if no SsoCustomUserHistory with the correct timestamp was found.")]public SsoCustomUserHistory ItemByTime(DateTime Index)
		{
			return TimeStamp(Index);
		}
		private SsoCustomUserHistory TimeStamp(DateTime TimeStamp)
		{
			SsoCustomUserHistory o = null;
		    SsoCustomUserHistoriesEnumerator enumer = GetEnumerator();
		    while (enumer.MoveNext())
			{
				o = enumer.Current;
				if (o != null)
				{
					// A match needs identical ticks; the DateTime Kind is not compared.
					if (o.StampTime.Equals(TimeStamp))
						return o;	
				}
			}
			return null;
		}
		[DispId(50012)]
        [Description("Returns a SsoCustomUserHistory by version. Returns null if no SsoCustomUserHistory with the given version was found.")]public SsoCustomUserHistory GetHistoryByVersion(Int32 Version)
		{
			SsoCustomUserHistory o = null;
            SsoCustomUserHistoriesEnumerator enumer = GetEnumerator();
		    while (enumer.MoveNext())
			{
				o = enumer.Current;
				// Linear search; the first member whose StampVersion equals Version wins,
				// otherwise null.
				if (o.StampVersion == Version)
					return o;
					
			}
			return null;
		}

		protected internal SsoCustomUserHistory CreateMember(DataRow dr)
		{
			SsoCustomUserHistory o = new SsoCustomUserHistory(m_Root, m_Parent);
			if (o != null) {
				// The history is tied to the root and parent before its stamp fields are filled
				// from the row.
				o.RefreshStamp(dr);
			}
			return o;
		}
	}
}

// Written in the shape of RegisterredRolePermissionHistories, its sibling of the same family.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Runtime.InteropServices;
using System.ComponentModel;

namespace FendeZo
{
	/// <summary>
	/// History list of one RegisterredRolePermission, keyed by StampVersion. It is filled from the
	/// server once per instance.
	/// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("839b78a0-a6d9-4e3b-8dc1-31e11742916a")]
	[ComVisible(true)]
    [Description("The history collection object for data type RegisterredRolePermission")]public class AleaRegisterredRolePermissionHistories : System.Collections.DictionaryBase
	{
	    private System.Collections.IDictionary m_diction;
	    private Root m_Root;
	    private DataObjectBase m_Parent;
	    internal AleaRegisterredRolePermissionHistories(Root root)
		{
			m_diction=this;
			m_Root = root;
		}
		[DispId(50000)]
        [Description("Tests if the member with the long/Key key is contained in this collection.")]public bool Contains(long key)
        {
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }
		/// <summary>
		/// Deliberately a no-op, so COM clients cannot empty the loaded history.
		/// </summary>
		[DispId(50001)]
        [Description("This method is empty and does nothing. It prevents from being executed.")]public void Clear()
        {
        }
		/// <summary>
		/// A null Parent keeps the previous parent. If none was ever set, the load throws and is
		/// wrapped in COMTreeException.
		/// </summary>
		[DispId(50002)]
        [Description("Init the collection with the object related to the parent only")]public void Init(DataObjectBase Parent)
		{
			try
			{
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
		
		/// <summary>
		/// Loads only when the list is empty, so repeated Init calls never reload or switch the
		/// parent's history.
		/// </summary>
		protected virtual bool InitializeCollection() 
		{
		    if (Count != 0) return false;
		    GetMembers();
		    return true;
		}

		private void GetMembers()
		{
			try
			{
			    // The parent identification is upper-cased before the query. The server-side match
			    // is expected in that form.
			    DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
				foreach(DataRow dr in dt.Rows)
				{
				    AleaRegisterredRolePermissionHistory newMember = CreateMember(dr);
					if (newMember != null)
						AddMemberToCollection(newMember);
				}
			}
			catch(Exception ex)
			{
				throw ex;
			}
		}
		/// <summary>
		/// Duplicate StampVersion values make Add throw, which stops the load part way.
		/// </summary>
		internal void AddMemberToCollection(AleaRegisterredRolePermissionHistory Obj)
		{
			m_diction.Add(Obj.StampVersion, Obj);
		}
		/// <summary>
		/// Order follows the internal hashtable, not version or time. An index outside the range
		/// returns null.
		/// </summary>
		[DispId(50010)]
        [Description("Returns a AleaRegisterredRolePermissionHistory by index. Returns null if no AleaRegisterredRolePermissionHistory with the given index was found.")]public AleaRegisterredRolePermissionHistory Item(int index)
		{
		    
			int RET = -1;
			AleaRegisterredRolePermissionHistory o = null;

		    AleaRegisterredRolePermissionHistoriesEnumerator enumer = GetEnumerator();
		    while (enumer.MoveNext())
			{
				RET ++;
				o = enumer.Current;
				if (RET == index)
					return o;
			}
			return null;
		}
		private AleaRegisterredRolePermissionHistoriesEnumerator GetEnumerator()
		{
		    return new AleaRegisterredRolePermissionHistoriesEnumerator(base.GetEnumerator());
		}

		public class AleaRegisterredRolePermissionHistoriesEnumerator
		{
		    System.Collections.IEnumerator baseEnumerator;
		                    
		    public AleaRegisterredRolePermissionHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
		    {
		        baseEnumerator = baseEnum;
		    }
		    public bool MoveNext()
		    {
		        return baseEnumerator.MoveNext();
		    }
		    public AleaRegisterredRolePermissionHistory Current
		    {
		        get
		        {
                    object o = baseEnumerator.Current;
                    return ((AleaRegisterredRolePermissionHistory)((System.Collections.DictionaryEntry)o).Value);
		        }
		    }
		    public void Reset()
		    {
		        baseEnumerator.Reset();
		    }
		}
		
		[DispId(50011)]
        [Description("Returns a AleaRegisterredRolePermissionHistory by time stamp.Returns null if no AleaRegisterredRolePermissionHistory with the correct timestamp was found.")]public AleaRegisterredRolePermissionHistory ItemByTime(DateTime Index)
		{
			return TimeStamp(Index);
		}
		/// <summary>
		/// This needs an exact DateTime equality, including ticks and Kind.
		/// </summary>
		private AleaRegisterredRolePermissionHistory TimeStamp(DateTime TimeStamp)
		{
			AleaRegisterredRolePermissionHistory o = null;
		    AleaRegisterredRolePermissionHistoriesEnumerator enumer = GetEnumerator();
		    while (enumer.MoveNext())
			{
				o = enumer.Current;
				if (o != null)
				{
					if (o.StampTime.Equals(TimeStamp))
						return o;	
				}
			}
			return null;
		}
		/// <summary>
		/// No null check on the entry here, unlike TimeStamp.
		/// </summary>
		[DispId(50012)]
        [Description("Returns a AleaRegisterredRolePermissionHistory by version. Returns null if no AleaRegisterredRolePermissionHistory with the given version was found.")]public AleaRegisterredRolePermissionHistory GetHistoryByVersion(Int32 Version)
		{
			AleaRegisterredRolePermissionHistory o = null;
            AleaRegisterredRolePermissionHistoriesEnumerator enumer = GetEnumerator();
		    while (enumer.MoveNext())
			{
				o = enumer.Current;
				if (o.StampVersion == Version)
					return o;
					
			}
			return null;
		}
		protected internal AleaRegisterredRolePermissionHistory CreateMember(DataRow dr)
		{
			AleaRegisterredRolePermissionHistory o = new AleaRegisterredRolePermissionHistory(m_Root, m_Parent);
			if (o != null) {
				o.RefreshStamp(dr);
			}
			return o;
		}
	}
}

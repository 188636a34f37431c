using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{
	/// <summary>
	/// The basic interface all data objects and data collections implement.
	/// </summary>
	public interface ITreeBase
	{
		Guid Identification();
		string ObjectType();
	}

	/// <summary>
	/// Marks an enum field with the Guid of the repository object it stands for.
	/// </summary>
	[Serializable]
	[AttributeUsage(AttributeTargets.Field)]
	public class EnumMetaIdentificationAttribute : Attribute
	{
		private String id;

		public EnumMetaIdentificationAttribute(String ID)
		{
			this.id = ID;
		}

		public String ID
		{
			get { return this.id; }
		}
	}

	/// <summary>
	/// Objects of the tree by Guid, and the time each object type was last written, so that
	/// collections of that type know when to refresh.
	/// </summary>
	public sealed class CacheManager
	{
		private readonly Hashtable m_ObjectCache = new Hashtable();
		private readonly Hashtable m_TypeCache = new Hashtable();

		public void Clear()
		{
			m_ObjectCache.Clear();
			m_TypeCache.Clear();
		}

		public void AddObject(ITreeBase Object)
		{
			m_ObjectCache[Object.Identification()] = new WeakReference(Object);
		}

		public ITreeBase GetObject(Guid ID)
		{
			WeakReference wr = (WeakReference)m_ObjectCache[ID];
			return wr == null ? null : (ITreeBase)wr.Target;
		}

		public void ObjectTypeSetTime(string ObjectType)
		{
			m_TypeCache[ObjectType] = DateTime.Now;
		}

		public bool ObjectTypeIsTimeNewer(string ObjectType, DateTime time)
		{
			object x = m_TypeCache[ObjectType];
			return x != null && (DateTime)x > time;
		}
	}

	/// <summary>
	/// History base for all history objects: one checked-in version of an object.
	/// </summary>
	public abstract class HistoryBase
	{
		internal const string MEMBER_VERSION = "StampVersion";
		internal const string MEMBER_ACTOR = "StampActor";
		internal const string MEMBER_TIME = "StampTime";
		internal const string MEMBER_STATUS = "StampStatus";

		private int m_StampVersion;
		private string m_StampActor;
		private DateTime m_StampTime;
		private int m_StampStatus;
		private Root m_Root;
		private DataObjectBase m_Parent;
		private bool m_Loaded;

		internal HistoryBase(DataObjectBase Parent)
		{
			m_Parent = Parent;
		}

		internal void SetRoot(Root root)
		{
			m_Root = root;
		}

		internal void RefreshStamp(DataRow dr)
		{
			m_StampVersion = Convert.ToInt32(dr[MEMBER_VERSION]);
			m_StampActor = dr[MEMBER_ACTOR] is DBNull ? null : dr[MEMBER_ACTOR].ToString();
			m_StampStatus = Convert.ToInt32(dr[MEMBER_STATUS]);
			m_StampTime = Convert.ToDateTime(dr[MEMBER_TIME]);
		}

		/// <summary>Loads the members of this version from the history.</summary>
		internal void GetMembers()
		{
			DataTable dt = m_Root.Data.SelectObjectHistory(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper(), m_StampVersion);
			if (dt != null && dt.Rows.Count > 0)
				RefreshMember(dt.Rows[0]);
			m_Loaded = true;
		}

		internal abstract void RefreshMember(DataRow dr);

		internal Root Root()
		{
			return m_Root;
		}

		internal DataObjectBase Parent()
		{
			return m_Parent;
		}

		internal bool Loaded
		{
			get { return m_Loaded; }
		}

		public int StampVersion { get { return m_StampVersion; } }
		public string StampActor { get { return m_StampActor; } }
		public DateTime StampTime { get { return m_StampTime; } }
		public int StampStatus { get { return m_StampStatus; } }
		public EReasonType StampReason { get { return (EReasonType)m_StampStatus; } }
	}
}

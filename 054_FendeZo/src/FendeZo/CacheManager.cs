/*
 * Keeps two caches: tree objects keyed by their Identification Guid, and, for each object type
 * name, the DateTime.Now of the latest ObjectTypeSetTime call, stored as permanent.
 */
using System;
using System.Runtime.InteropServices;
using System.ComponentModel;

namespace FendeZo
{
	[ComVisible(false)]
	internal sealed class CacheManager
	{
		[Browsable( false )]
		Cache m_ObjectCache; //speichert objecte
		Cache m_TypeCache;	//speichert letzte änderung

		public CacheManager()
		{
			m_ObjectCache = new Cache();
			m_TypeCache = new Cache();
		}

		public void Clear()
		{
			m_ObjectCache.Clear();
			m_TypeCache.Clear();
		}

		public void AddObject( ITreeBase Object )
		{
			m_ObjectCache.Insert( Object.Identification() , Object);	
		}
		
		public ITreeBase GetObject( Guid ID )
		{
			return (ITreeBase)m_ObjectCache.Get( ID ) ;
		}

		public void ObjectTypeSetTime( string ObjectType )
		{
			m_TypeCache.Insert( ObjectType , DateTime.Now , CacheItemLifetime.Permanent  );
		}

		/// <summary>
		/// Returns true only when the recorded time is strictly later than time. For example, a
		/// type set at 10:00:05 and asked about with 10:00:00 gives true. An unrecorded type gives
		/// false.
		/// </summary>
		public bool ObjectTypeIsTimeNewer( string ObjectType , DateTime time )
		{
			object x = m_TypeCache.Get( ObjectType );
			if(x!=null)
			{
				DateTime changed = (DateTime)x;
				return changed > time;
			}
			return false;
		}
	}
}

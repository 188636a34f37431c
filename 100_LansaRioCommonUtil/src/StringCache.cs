using System.Collections;

namespace LansaRio.Common.Util
{
	/// <summary>
	/// Summary description for StringCache.
	/// </summary>
	public class StringCache
	{
		// ---------------------------------------------------------------
		/// <summary>
		/// Returns the reference to the interned copy of the given string.
		/// If requested string retrieved from the collection of previously interned strings.
		/// If requested string retrieved for the first time it is added to the collection 
		/// of previously interned strings.
		/// <br>All requests for the same string return the same reference to interned string.</br>
		/// <br>Method is thread-safe.</br> 
		/// </summary>
		/// <returns>Interned copy of the specified string.
		/// <br>If this instance of the string strings is not in the collection of interned strings,
		/// a reference to the current instance is returned.</br></returns> 
		public static string Intern( string str )
		{
			// assuming that string are not reallocated while cached!!!
			if (!s_caching || str == null) return str;

			// Read outside the lock, so two threads may both miss; each then stores its own copy,
			// and the later store wins.
			string interned = (string) s_cache[str];
			if (interned == null)
			{
				lock(s_padLock)
				{
					// Storing the string as its own value makes later lookups of equal text return
					// this first reference.
					s_cache[str] = str;
					interned = str;
				}
			}
			
			// Entries are never removed, so the cache grows with every distinct string.
			return interned;
		}


		// ---------------------------------------------------------------
		/// <summary>
		/// Sets, whether strings are cached using <c>StringCache</c>.
		/// Default value - <c>true</c>
		/// </summary>
		public static bool Caching
		{
			get
			{ 
				return s_caching; 
			}
			set
			{ 
				// Turning caching off leaves existing entries in place; Intern then returns its
				// argument unchanged.
				s_caching = value; 
			}
		}

		// ---------------------------------------------------------------
		/// <summary>
		/// Returns number of string stored in cache
		/// </summary>
		public static int Size
		{
			get
			{ 
				return s_cache.Count; 
			}
		}

		// ---------------------------------------------------------------
		private StringCache()
		{}

		// ---------------------------------------------------------------
		// Statics
		// ---------------------------------------------------------------
		static private bool s_caching = true;
		static private IDictionary s_cache = new Hashtable();
		static private object s_padLock = new object();
	}
}

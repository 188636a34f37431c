/*
 * Turns exception list XML files into cached lookups. The singleton factory reads each file once
 * per full path, has components stamp their ids onto their exceptions, and indexes them by class
 * name and exception id. Callers then resolve ids, dropping any auxiliary code, or ':'-joined
 * error refs, where misses become "unknown" entries.
 */
using System;
using System.Collections;
using System.IO;
using System.Xml.Serialization;

namespace LansaRio.Common.Util.ExceptionInfo
{
	/// <summary>
	/// Finds the exception descriptions of an application.
	/// </summary>
	public interface IExceptionInfoLookup
	{
		/// <summary>The exception of that class, or null.</summary>
		ExceptionInfo GetByClassName(string className);

		/// <summary>The exception of that id (an auxiliary code is ignored), or null.</summary>
		ExceptionInfo GetByExceptionId(string exceptionId);

		/// <summary>One entry per ':'-separated exception ref; unknown ids give the "unknown" entry.</summary>
		ExceptionInfo[] DecodeErrorIdRef(string errorIdRef);

		ExceptionInfo[] GetAll();
	}

	/// <summary>
	/// Loads and keeps one lookup per exception list file (an XML-serialised
	/// ApplicationExceptions).
	/// </summary>
	public sealed class ExceptionInfoLookupFactory
	{
		private static readonly ExceptionInfoLookupFactory s_instance = new ExceptionInfoLookupFactory();

		private readonly Hashtable _lookups = new Hashtable();

		private ExceptionInfoLookupFactory()
		{
		}

		public static ExceptionInfoLookupFactory Instance
		{
			get { return s_instance; }
		}

		public IExceptionInfoLookup GetExceptionInfoLookup(string filePath)
		{
			// The full path is the key, so relative and absolute spellings of one file share an
			// entry.
			string key = Path.GetFullPath(filePath);
			lock (_lookups.SyncRoot)
			{
				IExceptionInfoLookup lookup = (IExceptionInfoLookup)_lookups[key];
				if (lookup == null)
				{
					ApplicationExceptions exceptions;
					// Loading happens inside the lock, so concurrent first requests read the file
					// only once. A read or parse failure throws and caches nothing.
					using (StreamReader reader = new StreamReader(key))
					{
						exceptions = (ApplicationExceptions)new XmlSerializer(typeof(ApplicationExceptions)).Deserialize(reader);
					}
					// This must run before the lookup is built, since ExceptionId stays null until
					// the component id is set.
					exceptions.ResolveComponentExceptionInfoIds();
					lookup = new ExceptionInfoLookup(exceptions);
					_lookups[key] = lookup;
				}
				return lookup;
			}
		}

		public void Clear()
		{
			lock (_lookups.SyncRoot)
			{
				_lookups.Clear();
			}
		}

		private class ExceptionInfoLookup : IExceptionInfoLookup
		{
			private readonly ExceptionInfo[] _all;
			private readonly Hashtable _byClassName = new Hashtable();
			private readonly Hashtable _byId = new Hashtable();

			public ExceptionInfoLookup(ApplicationExceptions exceptions)
			{
				_all = exceptions.AllExceptions;
				foreach (ExceptionInfo info in _all)
				{
					// Duplicate class names or ids keep the later entry.
					_byClassName[info.ClassName] = info;
					_byId[info.ExceptionId] = info;
				}
			}

			public ExceptionInfo GetByClassName(string className)
			{
				return (ExceptionInfo)_byClassName[className];
			}

			public ExceptionInfo GetByExceptionId(string exceptionId)
			{
				// "1-7-8002" is looked up as "1-7".
				return (ExceptionInfo)_byId[ExceptionInfo.GetExceptionIdWithoutAuxiliaryCode(exceptionId)];
			}

			public ExceptionInfo[] DecodeErrorIdRef(string errorIdRef)
			{
				string[] refs = errorIdRef.Split(':');
				ExceptionInfo[] result = new ExceptionInfo[refs.Length];
				for (int i = 0; i < refs.Length; i++)
				{
					result[i] = GetByExceptionId(refs[i]);
					if (result[i] == null)
					{
						// A new entry is created each time, so changing one does not affect the
						// others.
						result[i] = ExceptionInfo.CreateUnknown();
					}
				}
				return result;
			}

			public ExceptionInfo[] GetAll()
			{
				// A shallow copy: callers may reorder the array but share the ExceptionInfo
				// objects.
				return (ExceptionInfo[])_all.Clone();
			}
		}
	}
}

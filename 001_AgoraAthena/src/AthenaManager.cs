/*
 * Keeps workbooks in a keyed store, and a background thread moves each idle one step at a time to
 * cheaper forms: serialized bytes, gzip-compressed bytes, then a temp file in the working
 * directory. The private constructor of the single Instance starts that thread. It sweeps the
 * store under a lock, raises each entry's idle counter and lets CheckEntry pick at most one
 * transition per entry. Get and Copy turn an entry back into a live workbook from whatever form it
 * is in, using the supplied credentials. Add, Update, Get, Copy and Remove take the same lock on
 * _dataStore as the sweep.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Threading;
using System.IO;
using System.IO.Compression;
using Agora.Athena.Datasources;
using Agora.Athena.Perf;

namespace Agora.Athena
{
	public class AthenaManager
	{
		/// <summary>
		/// Built when the type initializes, so the sweep thread starts as soon as Instance is first
		/// touched.
		/// </summary>
		public static AthenaManager Instance = new AthenaManager();
		private Dictionary<string, AthenaManagerEntry> _dataStore = new Dictionary<string, AthenaManagerEntry>();
		private string _workingDirectory;

		private bool _allowSerialization = true;
		private bool _allowCompression = false;
		/// <summary>
		/// Disk moves stay off until WorkingDirectory is set to a directory that exists or can be
		/// created.
		/// </summary>
		private bool _allowDiskAccess = false;

		private int _iterationsUntilSerialize = 5;
		private int _iterationsUntilCompress = 10;
		private int _iterationsUntilToDisk = 10;
		private int _idleCount = 0;
		/// <summary>
		/// The number of one-second ticks between sweeps, and not the per-entry threshold.
		/// </summary>
		private int _idleTime = 10;
		private bool _alive = true;


		private AthenaManager()
		{
			StartThread();
		}

		public int IdleTime
		{
			get { return _idleTime; }
			set { _idleTime = value; }
		}

		public int IterationsUntilSerialize
		{
			get { return _iterationsUntilSerialize; }
			set { _iterationsUntilSerialize = value; }
		}

		public int IterationsUntilCompress
		{
			get { return _iterationsUntilCompress; }
			set { _iterationsUntilCompress = value; }
		}

		public string WorkingDirectory
		{
			get { return _workingDirectory; }
			set
			{
				_workingDirectory = value;

				// File paths are built as directory + UID + ".tmp", so the separator must be
				// present: "/data/cache" becomes "/data/cache/", giving "/data/cache/book1.tmp".
				if (_workingDirectory.EndsWith(Path.DirectorySeparatorChar.ToString()) == false)
				{
					_workingDirectory += Path.DirectorySeparatorChar;
				}

				_allowDiskAccess = true;

				if (Directory.Exists(_workingDirectory) == false)
				{
					try
					{
						Directory.CreateDirectory(_workingDirectory);
					}
					catch (Exception)
					{
						// If the directory cannot be created, disk moves are turned back off, so
						// CheckEntry never chooses ToDisk.
						_allowDiskAccess = false;
						_workingDirectory = "";
					}
				}
			}
		}

		public int IterationsUntilToDisk
		{
			get { return _iterationsUntilToDisk; }
			set { _iterationsUntilToDisk = value; }
		}

		public bool AllowDiskAccess
		{
			get { return _allowDiskAccess; }
		}

		public bool AllowSerialization
		{
			get { return _allowSerialization; }
			set { _allowSerialization = value; }
		}

		public bool AllowCompression
		{
			get { return _allowCompression; }
			set { _allowCompression = value; }
		}

		public int StoredData
		{
			get
			{
				// Counts only bytes held in Data, meaning serialized or compressed entries. Live
				// or on-disk entries hold an empty array and add zero.
				int dataSize = 0;

				lock (_dataStore)
				{
					foreach (KeyValuePair<string, AthenaManagerEntry> kv in _dataStore)
					{
						dataSize += kv.Value.Data.Length;
					}
				}

				return dataSize;
			}
		}

		public int Count
		{
			get { return _dataStore.Count; }
		}

		private void StartThread()
		{
			Thread thread = new Thread(new ThreadStart(CheckEntrys));
			thread.Priority = ThreadPriority.BelowNormal;
			// A new Thread is a foreground thread by default, so this loop keeps the process
			// running until Dispose clears _alive.
			thread.Start();
		}

		private void CheckEntrys()
		{
			while (_alive)
			{
				// With IdleTime 10 a sweep runs when _idleCount reaches 11, so about every 11
				// seconds. Each sweep adds one to every entry's IdleTime.
				if (_idleCount > _idleTime)
				{
					lock (_dataStore)
					{
						long perftime = Stopwatch.GetTimestamp();

						try
						{
							foreach (KeyValuePair<string, AthenaManagerEntry> kv in _dataStore)
							{
								kv.Value.IdleTime++;

								// An exception from one entry ends this pass for the entries after
								// it. They are visited again on the next sweep.
								CheckEntry(kv.Value);
							}
						}
						catch (Exception) { }

						AthenaPerformance.SetRawValue("Agora.Athena", "Manager Check Time", Stopwatch.GetTimestamp() - perftime);
					}

					_idleCount = 0;
				}

				_idleCount++;

				Thread.Sleep(1000);
			}

			// Runs once the loop ends after Dispose, dropping all entries. Their temp files are
			// not deleted here.
			_dataStore.Clear();
		}

		/// <summary>
		/// Branch order sets the path: an unserialized entry reaches IterationsUntilSerialize
		/// (default 5) and is serialized, resetting IdleTime. Later it is compressed if allowed,
		/// then written to disk. Each step waits a fresh threshold because each transition sets
		/// IdleTime back to 0.
		/// </summary>
		private void CheckEntry(AthenaManagerEntry entry)
		{
			if (entry.IsOnDisk)
			{
				return;
			}

			if (entry.IsCompressed && _allowDiskAccess == true && entry.IdleTime >= _iterationsUntilToDisk)
			{
				ToDisk(entry);
				return;
			}
			else if (entry.IsSerialized && entry.IsCompressed == false && _allowCompression == true && entry.IdleTime >= _iterationsUntilCompress)
			{
				ToCompression(entry);
				return;
			}
			else if (entry.IsSerialized && _allowDiskAccess == true && entry.IdleTime >= _iterationsUntilToDisk)
			{
				ToDisk(entry);
				return;
			}
			else if (entry.IsSerialized == false && _allowSerialization == true && entry.IdleTime >= _iterationsUntilSerialize)
			{
				ToSerial(entry);
				return;
			}
			else if (entry.IsSerialized == false && entry.IsCompressed == false && _allowCompression == true && entry.IdleTime >= _iterationsUntilCompress)
			{
				ToCompression(entry);
				return;
			}
			else if (entry.IsSerialized == false && _allowDiskAccess == true && entry.IdleTime >= _iterationsUntilToDisk)
			{
				ToDisk(entry);
				return;
			}
		}

		private void ToDisk(AthenaManagerEntry entry)
		{
			// FileMode.CreateNew throws if the file exists, so any leftover file for this UID is
			// removed first.
			File.Delete(_workingDirectory + entry.UID + ".tmp");

			FileStream file = new FileStream(_workingDirectory + entry.UID + ".tmp", FileMode.CreateNew);

			try
			{
				BinaryWriter binWriter = new BinaryWriter(file);

				// Byte forms get a length prefix. A live workbook is written directly by its own
				// writer, and FromDisk tells the two apart by the flags, which stay set.
				if (entry.IsSerialized || entry.IsCompressed)
				{
					binWriter.Write(entry.Data.Length);
					binWriter.Write(entry.Data, 0, entry.Data.Length);
				}
				else
				{
					entry.Workbook.ToBinaryWriter(binWriter);
				}
			}
			catch (Exception ex)
			{
				Console.WriteLine("Failed To Write Book To Disk - " + ex.Message);
				// On failure the entry keeps its in-memory form and waits another full threshold
				// before retrying.
				entry.IdleTime = 0;
				return;
			}
			finally
			{
				file.Close();
			}

			entry.IsOnDisk = true;
			entry.Data = new byte[0];
			entry.Workbook = null;
			entry.IdleTime = 0;
		}

		private void FromDisk(AthenaManagerEntry entry, string userName, string password)
		{
			FileStream file = new FileStream(_workingDirectory + entry.UID + ".tmp", FileMode.Open);

			try
			{
				BinaryReader binReader = new BinaryReader(file);

				if (entry.IsCompressed)
				{
					int dataSize = binReader.ReadInt32();

					// OrgSize, saved by ToCompression, sizes the buffer that Decompress fills.
					entry.Workbook = AthenaWorkbook.FromBytes(Decompress(binReader.ReadBytes(dataSize), entry.OrgSize), userName, password);
				}
				else if (entry.IsSerialized)
				{
					// Skips the length prefix that ToDisk wrote before the serialized bytes.
					binReader.ReadInt32();
					entry.Workbook = AthenaWorkbook.FromBinaryReader(binReader, userName, password);
				}
				else
				{
					entry.Workbook = AthenaWorkbook.FromBinaryReader(binReader, userName, password);
				}
			}
			finally
			{
				file.Close();
			}

			File.Delete(_workingDirectory + entry.UID + ".tmp");

			// This runs only when reading succeeds, so the file is deleted and the flags are
			// cleared only then.
			entry.IsOnDisk = false;
			entry.IsCompressed = false;
			entry.IsSerialized = false;
			entry.IdleTime = 0;
		}

		private void ToCompression(AthenaManagerEntry entry)
		{
			if (entry.IsSerialized == false)
			{
				entry.Data = entry.Workbook.ToBytes();
			}

			// Records the uncompressed length so Decompress can allocate the exact buffer later.
			entry.OrgSize = entry.Data.Length;
			entry.Data = Compress(entry.Data);
			entry.Workbook = null;
			entry.IsCompressed = true;
			entry.IdleTime = 0;
		}

		private void FromCompression(AthenaManagerEntry entry, string userName, string password)
		{
			entry.Workbook = AthenaWorkbook.FromBytes(Decompress(entry.Data, entry.OrgSize), userName, password);
			entry.Data = new byte[0];
			entry.IsCompressed = false;
			entry.IsSerialized = false;
			entry.IsOnDisk = false;
			entry.IdleTime = 0;
		}

		private void ToSerial(AthenaManagerEntry entry)
		{
			try
			{
				entry.Data = entry.Workbook.ToBytes();
				entry.IsSerialized = true;
				entry.Workbook = null;
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.Message);
			}

			entry.IdleTime = 0;
		}

		private void FromSerial(AthenaManagerEntry entry, string userName, string password)
		{
			entry.Workbook = AthenaWorkbook.FromBytes(entry.Data, userName, password);
			entry.Data = new byte[0];
			entry.IsCompressed = false;
			entry.IsSerialized = false;
			entry.IsOnDisk = false;
			entry.IdleTime = 0;
		}

		private static byte[] Compress(byte[] data)
		{
			MemoryStream tmp = new MemoryStream();
			GZipStream gz = new GZipStream(tmp, CompressionMode.Compress);
			gz.Write(data, 0, data.Length);
			// Closing the gzip stream writes its final block, so it must come before ToArray reads
			// the buffer.
			gz.Close();

			return tmp.ToArray();
		}

		private static byte[] Decompress(byte[] data, int orgSize)
		{
			MemoryStream tmp = new MemoryStream(data);
			GZipStream gz = new GZipStream(tmp, CompressionMode.Decompress);

			byte[] decompressed = new byte[orgSize];

			int read = 0;
			int count;

			// Read can return fewer bytes than asked, so it loops until orgSize bytes are filled
			// or the stream ends.
			while (read < decompressed.Length && (count = gz.Read(decompressed, read, decompressed.Length - read)) > 0)
			{
				read += count;
			}

			gz.Close();

			return decompressed;
		}

		public void Dispose()
		{
			// Only signals the sweep thread, which stops after its current sleep.
			_alive = false;
		}

		public void Clear()
		{
			lock (_dataStore)
			{
				_dataStore.Clear();
			}
		}

		public void Add(string key, AthenaWorkbook workbook)
		{
			long perftime = Stopwatch.GetTimestamp();


			// An existing key is treated as a replacement, and a missing key in Update falls back
			// to here.
			if (Contains(key))
			{
				Update(key, workbook);
				return;
			}

			AthenaManagerEntry entry = new AthenaManagerEntry();

			entry.Workbook = workbook;
			// An empty array instead of null keeps StoredData from failing on live entries.
			entry.Data = new byte[0];
			entry.IsCompressed = false;
			entry.IsSerialized = false;
			entry.IsOnDisk = false;
			entry.IdleTime = 0;
			entry.UID = key;

			lock (_dataStore)
			{
				_dataStore.Add(key, entry);
			}

			AthenaPerformance.SetRawValue("Agora.Athena", "Workbook Storage Time", Stopwatch.GetTimestamp() - perftime);
			AthenaPerformance.SetRawValue("Agora.Athena", "Manager Book Count", _dataStore.Count);
		}

		public void Update(string key, AthenaWorkbook workbook)
		{
			long perftime = Stopwatch.GetTimestamp();

			if (Contains(key) == false)
			{
				Add(key, workbook);
				return;
			}

			lock (_dataStore)
			{
				// Resets the entry to a live workbook. If the entry was on disk, its old temp file
				// stays until a later ToDisk deletes it before writing.
				_dataStore[key].Workbook = workbook;
				_dataStore[key].Data = new byte[0];
				_dataStore[key].IsCompressed = false;
				_dataStore[key].IsOnDisk = false;
				_dataStore[key].IsSerialized = false;
				_dataStore[key].IdleTime = 0;
			}

			AthenaPerformance.SetRawValue("Agora.Athena", "Workbook Storage Time", Stopwatch.GetTimestamp() - perftime);
		}

		public void Copy(string key, string newKey, string userName, string password)
		{
			lock (_dataStore)
			{
				// The source is restored to a live workbook first, because ToCopy needs the
				// object. Add then takes the same lock again on this thread, which Monitor allows.
				if (_dataStore[key].IsOnDisk)
				{
					FromDisk(_dataStore[key], userName, password);
				}
				else if (_dataStore[key].IsCompressed)
				{
					FromCompression(_dataStore[key], userName, password);
				}
				else if (_dataStore[key].IsSerialized)
				{
					FromSerial(_dataStore[key], userName, password);
				}

				Add(newKey, _dataStore[key].Workbook.ToCopy());
			}
		}

		/// <summary>
		/// The dictionary indexer throws KeyNotFoundException for an unknown key. A workbook
		/// already live is returned as is, without resetting its IdleTime.
		/// </summary>
		public AthenaWorkbook Get(string key, string SQSUserName, string SQSPassword)
		{
			long perftime;

			lock (_dataStore)
			{
				perftime = Stopwatch.GetTimestamp();

				if (_dataStore[key].IsOnDisk)
				{
					FromDisk(_dataStore[key], SQSUserName, SQSPassword);
				}
				else if (_dataStore[key].IsCompressed)
				{
					FromCompression(_dataStore[key], SQSUserName, SQSPassword);
				}
				else if (_dataStore[key].IsSerialized)
				{
					FromSerial(_dataStore[key], SQSUserName, SQSPassword);
				}

				AthenaPerformance.SetRawValue("Agora.Athena", "Workbook Load Time", Stopwatch.GetTimestamp() - perftime);
				AthenaPerformance.Increment("Agora.Athena", "Manager Gets/Sec");

				// Returns the stored instance itself, which stays in the entry until the sweep
				// demotes it again.
				return _dataStore[key].Workbook;
			}
		}

		public bool Contains(string key)
		{
			bool contains;

			lock (_dataStore)
			{
				contains = _dataStore.ContainsKey(key);
			}

			return contains;
		}

		public void RemoveLike(string startingKey)
		{
			List<string> keys = new List<string>();

			// Keys are gathered first because removing from a Dictionary while enumerating it
			// throws.
			foreach (KeyValuePair<string, AthenaManagerEntry> kv in _dataStore)
			{
				if (kv.Key.StartsWith(startingKey))
				{
					keys.Add(kv.Key);
				}
			}

			for (int x = 0; x < keys.Count; x++)
			{
				Remove(keys[x]);
			}
		}

		public void Remove(string key)
		{
			lock (_dataStore)
			{
				if (_dataStore.ContainsKey(key))
				{
					// Only on-disk entries own a temp file, so only those need the file removed.
					if (_dataStore[key].IsOnDisk)
					{
						File.Delete(_workingDirectory + _dataStore[key].UID + ".tmp");
					}

					_dataStore.Remove(key);
				}
			}

			AthenaPerformance.SetRawValue("Agora.Athena", "Manager Book Count", _dataStore.Count);
		}
	}

	/// <summary>
	/// Holds one workbook in a single form: live in Workbook, or as bytes in Data with IsSerialized
	/// or IsCompressed, or on disk. On-disk entries keep those two flags to show which format the
	/// file holds. UID is the store key, used in the temp file name.
	/// </summary>
	class AthenaManagerEntry
	{
		public AthenaWorkbook Workbook;
		public byte[] Data;
		public bool IsSerialized, IsCompressed, IsOnDisk;
		public int IdleTime, OrgSize;
		public string UID;
	}
}

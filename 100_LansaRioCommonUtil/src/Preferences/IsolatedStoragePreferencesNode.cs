/*
 * Keeps preferences as files in the user's isolated store for the current domain. Each node is a
 * directory whose path is its slash-separated AbsolutePath rewritten with backslashes, and each
 * key is a file in it holding bytes, text or XML. The base class drives the Storage* overrides,
 * and child nodes are new instances built under this one. The static constructor builds only a
 * user root, and the system root stays null.
 */
using System;
using System.Xml.Serialization;
using System.IO;
using System.IO.IsolatedStorage;
using System.Collections;

namespace LansaRio.Common.Util.Preferences
{
	internal class IsolatedStoragePreferencesNode : AbstractPreferencesNode
	{
		private const char IsolatedStoragePathSeparatorChar = '\\';

		private static readonly IPreferencesNode isSystemRootNode;
		private static readonly IPreferencesNode isUserRootNode;

		/// <summary>
		/// Each instance opens its own handle to the store, and prefix, set once in the
		/// constructor, ends in the separator.
		/// </summary>
		private readonly IsolatedStorageFile isRepresentative;
		private readonly string prefix;
		private const string StarWildcard = "*";

		static IsolatedStoragePreferencesNode()
		{
			try
			{
				isSystemRootNode = null;
				isUserRootNode = new IsolatedStoragePreferencesNode(null, String.Empty, false);
			}
			catch (Exception e)
			{
				// This is thrown from a static constructor, so callers see it wrapped in a
				// TypeInitializationException on first use of the class.
				throw new PreferencesStorageException("Exception raised while initializing RegistryUserPreferencesNode", e);
			}
		}

		#region constructors

		internal IsolatedStoragePreferencesNode(AbstractPreferencesNode parent, string name, bool isSystemNode) :
			base(parent, name, false)
		{
			try
			{
				isRepresentative = IsolatedStorageFile.GetUserStoreForDomain();

				string absolutePath = this.AbsolutePath.Replace('/', IsolatedStoragePathSeparatorChar);

				isRepresentative.CreateDirectory(absolutePath);
				prefix = absolutePath + IsolatedStoragePathSeparatorChar;
			}
			catch (Exception e)
			{
				throw new PreferencesStorageException("Exception raised while creating IsolatedStorageUserPreferencesNode", e);
			}
		}

		#endregion

		#region methods to locate or create/remove child nodes

		protected override IPreferencesNode StorageGetChildNodeForPath(string childNodeName)
		{
			return new IsolatedStoragePreferencesNode(this,
				childNodeName,IsSystemNode);
		}

		protected override void StorageSynchronize()
		{
		}

		#endregion

		#region methods to for actions on the local preferences
		#region get preference methods

		protected override byte[] StorageGetBinary(string key)
		{
			string filePath = prefix + key;
			// GetFileNames with the full path as pattern returns bare file names, so the key
			// itself is looked for, and an absent key gives null rather than an exception.
			string[] paths = isRepresentative.GetFileNames(filePath);
			if (!((IList)paths).Contains(key))
			{
				return null;
			}
			else
			{
				Stream theFile =
					new IsolatedStorageFileStream(filePath,
					FileMode.Open,
					FileAccess.Read,
					isRepresentative);

				BinaryReader reader = new BinaryReader(theFile);
				byte[] data = new Byte[theFile.Length];
				reader.Read(data, 0, (int)theFile.Length);
				reader.Close();
				return data;
			}
		}


		protected override object StorageGetSerializedObject(string key, XmlSerializer serializer)
		{
			string filePath = prefix + key;
			string[] paths = isRepresentative.GetFileNames(filePath);
			if (!((IList)paths).Contains(key))
			{
				return null;
			}
			else
			{
				Stream theFile =
					new IsolatedStorageFileStream(filePath,
						FileMode.Open,
						FileAccess.Read,
						isRepresentative);
				// The caller's serializer must match the type StoragePutSerializableObject wrote,
				// since that one is built from the value's runtime type.
				object o = serializer.Deserialize(theFile);
				theFile.Close();
				return o;
			}
		}

		protected override string StorageGetText(string key)
		{
			string filePath = prefix + key;
			string[] paths = isRepresentative.GetFileNames(filePath);
			if (!((IList)paths).Contains(key))
			{
				return null;
			}
			else
			{
				Stream theFile =
					new IsolatedStorageFileStream(filePath,
						FileMode.Open,
						FileAccess.Read,
						isRepresentative);
				TextReader reader = new StreamReader(theFile);
				string text = reader.ReadToEnd();
				reader.Close();
				return text;
			}
		}

		protected override string[] StorageKeys()
		{
			// Bare file names come back, and these are exactly the keys.
			return isRepresentative.GetFileNames(prefix + StarWildcard);
		}

		#endregion
		#region put preference methods

		protected override void StoragePutBinary(string key, byte[] val)
		{
			string filePath = prefix + key;
			// FileMode.Create replaces any existing value for the key, and closing the writer also
			// closes the stream.
			Stream theFile =
				new IsolatedStorageFileStream(filePath,
				FileMode.Create,
				FileAccess.Write,
				isRepresentative);
			BinaryWriter binaryWriter = new BinaryWriter(theFile);
			binaryWriter.Write(val);
			binaryWriter.Close();
		}

		protected override void StoragePutSerializableObject(string key, object val)
		{
			string filePath = prefix + key;
			Stream theFile =
				new IsolatedStorageFileStream(filePath,
					FileMode.Create,
					FileAccess.Write,
					isRepresentative);
			// This is built from val's runtime type, so a null val throws NullReferenceException
			// here.
			XmlSerializer serializer = new XmlSerializer(val.GetType());
			serializer.Serialize(theFile, val);
			theFile.Close();
		}

		protected override void StoragePutText(string key, string val)
		{
			string filePath = prefix + key;
			Stream theFile =
				new IsolatedStorageFileStream(filePath,
				FileMode.Create,
				FileAccess.Write,
				isRepresentative);
			TextWriter writer = new StreamWriter(theFile);
			writer.Write(val);
			writer.Close();
		}

		#endregion
		#region remove preferences and nodes

		protected override void StorageRemoveAllPreferencesFromNode()
		{
			// The prefix is re-added because names come back bare. Only files are deleted, so
			// child node directories survive.
			string[] paths = isRepresentative.GetFileNames(prefix + StarWildcard);
			foreach (string path in paths)
			{
				isRepresentative.DeleteFile(prefix + path);
			}
		}

		protected override void StorageRemoveNode()
		{
			// Deletes this node's directory tree, then closes the store handle this instance
			// holds.
			RemoveNodeRecursive(AbsolutePath.Replace('/', IsolatedStoragePathSeparatorChar));
			isRepresentative.Close();
		}

		/// <summary>
		/// Depth first: files, then each subdirectory recursively, then the directory itself,
		/// because DeleteDirectory fails on a directory that is not empty.
		/// </summary>
		private void RemoveNodeRecursive(string directoryPath)
		{
			string directoryPathSep = directoryPath + IsolatedStoragePathSeparatorChar;
			string[] paths = isRepresentative.GetFileNames(directoryPathSep + StarWildcard);

			foreach (string path in paths)
			{
				isRepresentative.DeleteFile(directoryPathSep + path);
			}

			string[] subDirPaths = isRepresentative.GetDirectoryNames(directoryPathSep + StarWildcard);

			foreach (string subPath in subDirPaths)
			{
				RemoveNodeRecursive(directoryPathSep + subPath);
			}

			isRepresentative.DeleteDirectory(directoryPath);
		}
		

		

		/// <summary>
		/// Uses the same existence check as the getters: false when no file holds the key, true
		/// once it is deleted.
		/// </summary>
		protected override bool StorageRemovePreferenceFromNode(string key)
		{
			string filePath = prefix + key;
			string[] paths = isRepresentative.GetFileNames(filePath);
			if (!((IList)paths).Contains(key))
			{
				return false;
			}
			else
			{
				isRepresentative.DeleteFile(filePath);
				return true;
			}
		}

		#endregion
		#endregion

		/// <summary>
		/// Always null, as the static constructor never builds a system root.
		/// </summary>
		internal static IPreferencesNode ISSystemRootNode
		{
			get { return isSystemRootNode; }
		}

		internal static IPreferencesNode ISUserRootNode
		{
			get { return isUserRootNode; }
		}
	}
}

/*
 * Stores a tree of preference nodes on disk. Each node is a directory, and each preference is a
 * file in that directory named by its key, holding raw bytes, text or an XmlSerializer document.
 * Two root nodes, one for the system tree and one for the user tree, are created when the type is
 * first used. They sit under the common and the local application data folders, below a folder
 * built from the current domain's identity and the nearest calling assembly's identity. Child
 * nodes are made on request, and each node's constructor creates its directory, so keys can be
 * read and written at once.
 */
using System;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using LansaRio.Common.Util.Preferences.Util;

namespace LansaRio.Common.Util.Preferences {
  /// <summary>
  /// PreferencesNode implementation that stores preferences in plain files.
  /// The directory structure mimics the structure of a PreferenceNode tree.
  /// Preferences that are stored in a particular node are stored as separate
  /// files in the directory representing the node.
  /// </summary>
  internal class WindowsFilePreferencesNode : AbstractPreferencesNode {
    /// <summary>
    /// The two roots are set once, by the static constructor.
    /// </summary>
    private static IPreferencesNode   fileSystemRootNode;
    private static IPreferencesNode   fileUserRootNode;
    private static readonly String          appSystemRootDirectory;
    private static readonly String          appUserRootDirectory;
    private static readonly String          appSpecificDirectoryName;

    private readonly DirectoryInfo fileSystemRepresentative;

    static WindowsFilePreferencesNode() {
      appSpecificDirectoryName  = @"LansaRio.Common.GUI.Preferences\Preferences\" +
				  Isolator.GetDomainIdentity(AppDomain.CurrentDomain) + Path.DirectorySeparatorChar
				   + Isolator.GetAssemblyIdentity(Isolator.GetNearestCallingAssembly());
      appSystemRootDirectory    = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)  + Path.DirectorySeparatorChar + appSpecificDirectoryName;
      appUserRootDirectory      = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)  + Path.DirectorySeparatorChar + appSpecificDirectoryName;
	  // These lines must stay after the directory assignments above, because the instance
	  // constructor appends AbsolutePath to appSystemRootDirectory or appUserRootDirectory.
	  fileSystemRootNode        = new WindowsFilePreferencesNode(null, String.Empty, true);
	  fileUserRootNode		    = new WindowsFilePreferencesNode(null, String.Empty, false);
    }

    internal static IPreferencesNode WindowsFileSystemRootNode {
      get { return fileSystemRootNode; }
    }

    internal static IPreferencesNode WindowsFileUserRootNode {
      get { return fileUserRootNode; }
    }

    /// <summary>
    /// The constructor of WindowsFilePreferencesNode. It creates the directory
    /// structure that this node represents if it does not exist. It also calls
    /// the constructor of its super class
    /// </summary>
    /// <param name="parent">
    /// A <see cref="AbstractPreferencesNode"/> object that is the parent this node.
    /// </param>
    /// <param name="name">
    /// The name of this node
    /// </param>
    /// <param name="isSystemNode">
    /// <code>true</code> for the system tree, <code>false</code> for the user tree
    /// </param>
    internal WindowsFilePreferencesNode(AbstractPreferencesNode parent, String name, bool isSystemNode)
    : base (parent, name, isSystemNode) {
      // AbsolutePath uses '/' separators, and replacing them maps the node path onto folders.
      // CreateDirectory returns the existing directory if it is already there. Any failure, such
      // as a denied or invalid path, is wrapped in a PreferencesStorageException.
      try {
        if ( isSystemNode ) {
          fileSystemRepresentative = Directory.CreateDirectory(appSystemRootDirectory 
			                               + AbsolutePath.Replace('/', Path.DirectorySeparatorChar));
        }
        else {
          fileSystemRepresentative = Directory.CreateDirectory(appUserRootDirectory 
			                               + AbsolutePath.Replace('/', Path.DirectorySeparatorChar));
        }
      } 
      catch (Exception ex ) {
        throw new PreferencesStorageException("Exception raised while creating FileUserPreferencesNode", ex);
      }
    }

    /// <summary>
    /// <see cref="AbstractPreferencesNode.StorageGetChildNodeForPath"/>
    /// </summary>
    /// <seealso cref="AbstractPreferencesNode.StorageGetChildNodeForPath"/>
    protected override IPreferencesNode StorageGetChildNodeForPath(string childNodeName) {
      // Each call makes a new node object. Asking again for the same name reaches the same folder,
      // because the constructor reuses an existing directory.
      return new WindowsFilePreferencesNode(this, childNodeName, IsSystemNode);
    }

    /// <summary>
    /// Every put writes its file straight away, so there is nothing left to flush.
    /// </summary>
    protected override void StorageSynchronize() {}

    protected override byte[] StorageGetBinary(String key) {
      // The key is used as the file name in this node's directory. If no such file exists, the
      // result is null.
      FileInfo preferenceFile = new FileInfo(fileSystemRepresentative.FullName + Path.DirectorySeparatorChar + key); 

      if (!preferenceFile.Exists) 
        return null;

      Stream inputStream  = preferenceFile.OpenRead();
      BinaryReader reader = new BinaryReader(inputStream);
      
      // The buffer is sized from the file length, and the whole file is read in one call.
      byte[] data         = new byte[preferenceFile.Length];
      reader.Read(data, 0, (int)preferenceFile.Length);
      
      reader.Close();

      return data;
    }

    protected override object StorageGetSerializedObject(String key, 
                                                         XmlSerializer serializer) {
      FileInfo preferenceFile = new FileInfo(fileSystemRepresentative.FullName + Path.DirectorySeparatorChar + key); 

      if (!preferenceFile.Exists) 
        return null;

      Stream inputStream = preferenceFile.OpenRead();
      XmlReaderSettings settings = new XmlReaderSettings();
      // DTD processing is prohibited and no resolver is set, so the document cannot pull in DTDs
      // or external entities.
      settings.DtdProcessing = DtdProcessing.Prohibit;
      settings.XmlResolver = null;
      XmlReader xmlReader = XmlReader.Create(inputStream, settings);
      object value = serializer.Deserialize(xmlReader);
      inputStream.Close();

      return value;
    }

    protected override String StorageGetText(String key) {
      FileInfo preferenceFile = new FileInfo(fileSystemRepresentative.FullName + Path.DirectorySeparatorChar + key); 

      if (!preferenceFile.Exists) 
        return null;

      Stream inputStream = preferenceFile.OpenRead();
      TextReader reader  = new StreamReader(inputStream);
      
      String returnValue = reader.ReadToEnd();
      reader.Close();
      
      return returnValue;
    }

    protected override String[] StorageKeys() {
      // Keys are the names of the files directly inside this directory. Subdirectories, which hold
      // child nodes, are not included.
      FileInfo[] preferenceFiles = fileSystemRepresentative.GetFiles();
      String[]   returnValue     = new String[preferenceFiles.Length];

      for(int i = 0; i < returnValue.Length; i++) {
        returnValue[i] = preferenceFiles[i].Name;
      }

      return returnValue;
    }

    protected override void StoragePutBinary(String key, byte[] val) {
      FileInfo preferenceFile = new FileInfo(fileSystemRepresentative.FullName + Path.DirectorySeparatorChar + key);

      // FileMode.Create overwrites any existing file, so putting a key replaces its old value.
      Stream outStream = preferenceFile.Open(FileMode.Create);
      BinaryWriter writer = new BinaryWriter(outStream);

      writer.Write(val);
      writer.Close();
    }

    protected override void StoragePutSerializableObject(String key, Object val) {
      FileInfo preferenceFile = new FileInfo(fileSystemRepresentative.FullName + Path.DirectorySeparatorChar + key);

      Stream outStream = preferenceFile.Open(FileMode.Create);
      // The serializer is built from val's runtime type. StorageGetSerializedObject depends on the
      // caller passing a serializer for a matching type.
      XmlSerializer serializer = new XmlSerializer(val.GetType());
      
      serializer.Serialize(outStream, val);
      outStream.Close();
    }

    protected override void StoragePutText(String key, String val) {
      FileInfo preferenceFile = new FileInfo(fileSystemRepresentative.FullName + Path.DirectorySeparatorChar + key);

      // CreateText also overwrites an existing file and writes the text as UTF-8.
      TextWriter textWriter   = preferenceFile.CreateText();
      textWriter.Write(val);
      textWriter.Close();
    }

    /// <summary>
    /// <see cref="AbstractPreferencesNode.StorageRemoveAllPreferencesFromNode"/>
    /// </summary>
    /// <seealso cref="AbstractPreferencesNode.StorageRemoveAllPreferencesFromNode"/>
    protected override void StorageRemoveAllPreferencesFromNode() {
      // Only this node's files are deleted; child directories and their preferences are kept.
      FileInfo[] fileArray     = fileSystemRepresentative.GetFiles();

      foreach (FileInfo file in fileArray) 
        file.Delete();
    }
		
    /// <summary>
    /// <see cref="AbstractPreferencesNode.StorageRemoveNode"/>
    /// </summary>
    /// <seealso cref="AbstractPreferencesNode.StorageRemoveNode"/>
    protected override void StorageRemoveNode() {
      // The recursive delete removes this directory, its preference files and every child node
      // directory below it.
      fileSystemRepresentative.Delete(true);
    }
		
    /// <summary>
    /// <see cref="AbstractPreferencesNode.StorageRemovePreferenceFromNode"/>
    /// </summary>
    /// <seealso cref="AbstractPreferencesNode.StorageRemovePreferenceFromNode"/>
    protected override bool StorageRemovePreferenceFromNode(String key) {
      FileInfo preferenceFile = new FileInfo(fileSystemRepresentative.FullName + Path.DirectorySeparatorChar + key);

      // Returns false when the key has no file, and true after deleting it.
      if (!preferenceFile.Exists) {
        return false;
      }
      
      preferenceFile.Delete();
      return true;
    }
  }
}

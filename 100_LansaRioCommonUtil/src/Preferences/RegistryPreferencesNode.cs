/*
 * Keeps preferences in the Windows registry below an application key built from the identity of
 * the current domain and of the nearest calling assembly, with each node's path mapped to a
 * subkey. Two static roots, one for the machine tree and one for the user tree, are built when the
 * class is first used, and children are made through StorageGetChildNodeForPath. Creating a node
 * creates its key. Each read opens the key afresh and treats a missing key as empty, and each
 * write recreates the key when needed. The Storage methods override the hooks of
 * AbstractPreferencesNode.
 */
using System;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using Microsoft.Win32;
using LansaRio.Common.Util.Preferences.Util;

namespace LansaRio.Common.Util.Preferences {
  /// <summary>
  /// Preferences node kept in the registry: one key per node under HKEY_LOCAL_MACHINE (system
  /// tree) or HKEY_CURRENT_USER (user tree), one value per preference. Text is a string value,
  /// byte arrays a binary value, other objects their XML serialisation as a string value.
  /// </summary>
  internal class RegistryPreferencesNode : AbstractPreferencesNode {
    /// <summary>
    /// Roots of the HKEY_LOCAL_MACHINE and HKEY_CURRENT_USER trees, built once in the static
    /// constructor.
    /// </summary>
    private static readonly IPreferencesNode registrySystemRootNode;
    private static readonly IPreferencesNode registryUserRootNode;
    private static readonly String           appSpecificKeyName;

    private readonly String keyPath;

    static RegistryPreferencesNode() {
      // Same per-domain / per-assembly separation as the file store.
      appSpecificKeyName = @"Software\LansaRio.Common.GUI.Preferences\Preferences\" +
                           Isolator.GetDomainIdentity(AppDomain.CurrentDomain) + @"\" +
                           Isolator.GetAssemblyIdentity(Isolator.GetNearestCallingAssembly());
      // appSpecificKeyName has to be set before these lines run, because the instance constructor
      // builds keyPath from it. Building the roots also creates their keys in both hives.
      registrySystemRootNode = new RegistryPreferencesNode(null, String.Empty, true);
      registryUserRootNode   = new RegistryPreferencesNode(null, String.Empty, false);
    }

    internal static IPreferencesNode RegistrySystemRootNode {
      get { return registrySystemRootNode; }
    }

    internal static IPreferencesNode RegistryUserRootNode {
      get { return registryUserRootNode; }
    }

    internal RegistryPreferencesNode(AbstractPreferencesNode parent, String name, bool isSystemNode)
    : base (parent, name, isSystemNode) {
      // Turns the node path into a registry path. "/UtilTestX/child" becomes appSpecificKeyName +
      // "\UtilTestX\child". A trailing slash is dropped, so a path of "/" adds nothing and maps to
      // the application key itself.
      keyPath = appSpecificKeyName + AbsolutePath.TrimEnd('/').Replace('/', '\\');
      try {
        // CreateSubKey opens the key, or creates it together with any missing parents. The handle
        // is closed at once because each later call opens its own. Any failure, such as lacking
        // the rights to write the machine tree, becomes a PreferencesStorageException.
        BaseKey.CreateSubKey(keyPath).Close();
      }
      catch (Exception ex) {
        throw new PreferencesStorageException("Exception raised while creating RegistryPreferencesNode", ex);
      }
    }

    private RegistryKey BaseKey {
      get { return IsSystemNode ? Registry.LocalMachine : Registry.CurrentUser; }
    }

    /// <summary>
    /// OpenSubKey returns null when the key no longer exists, for example after StorageRemoveNode,
    /// and the callers below treat that as an empty node.
    /// </summary>
    private RegistryKey OpenKey(bool writable) {
      return BaseKey.OpenSubKey(keyPath, writable);
    }

    protected override IPreferencesNode StorageGetChildNodeForPath(string childNodeName) {
      return new RegistryPreferencesNode(this, childNodeName, IsSystemNode);
    }

    protected override void StorageSynchronize() {
      using (RegistryKey key = OpenKey(true)) {
        if (key != null) key.Flush();
      }
    }

    private object GetValue(String name) {
      using (RegistryKey key = OpenKey(false)) {
        return key == null ? null : key.GetValue(name);
      }
    }

    /// <summary>
    /// Uses CreateSubKey rather than OpenKey, so a write still succeeds if the key was deleted
    /// after this node was made.
    /// </summary>
    private void SetValue(String name, object val, RegistryValueKind kind) {
      using (RegistryKey key = BaseKey.CreateSubKey(keyPath)) {
        key.SetValue(name, val, kind);
      }
    }

    /// <summary>
    /// Gives null both when the value is missing and when it holds a kind other than binary.
    /// </summary>
    protected override byte[] StorageGetBinary(String key) {
      return GetValue(key) as byte[];
    }

    /// <summary>
    /// Prohibiting DTDs and setting no resolver stops the stored text from loading external
    /// resources while it is read. A missing value gives null.
    /// </summary>
    protected override object StorageGetSerializedObject(String key, XmlSerializer serializer) {
      string xml = GetValue(key) as string;
      if (xml == null)
        return null;
      XmlReaderSettings settings = new XmlReaderSettings();
      settings.DtdProcessing = DtdProcessing.Prohibit;
      settings.XmlResolver = null;
      using (XmlReader xmlReader = XmlReader.Create(new StringReader(xml), settings)) {
        return serializer.Deserialize(xmlReader);
      }
    }

    /// <summary>
    /// Any stored kind is turned into text by ToString, so a binary value would read as
    /// "System.Byte[]".
    /// </summary>
    protected override String StorageGetText(String key) {
      object val = GetValue(key);
      return val == null ? null : val.ToString();
    }

    /// <summary>
    /// A missing key gives an empty array rather than an exception.
    /// </summary>
    protected override String[] StorageKeys() {
      using (RegistryKey key = OpenKey(false)) {
        return key == null ? new String[0] : key.GetValueNames();
      }
    }

    protected override void StoragePutBinary(String key, byte[] val) {
      SetValue(key, val, RegistryValueKind.Binary);
    }

    /// <summary>
    /// The serializer is built for the value's runtime type, and XmlSerializer throws for types it
    /// cannot handle, such as Hashtable. The tests expect this to reach callers as a
    /// PreferencesStorageException.
    /// </summary>
    protected override void StoragePutSerializableObject(String key, Object val) {
      XmlSerializer serializer = new XmlSerializer(val.GetType());
      StringWriter writer = new StringWriter();
      serializer.Serialize(writer, val);
      SetValue(key, writer.ToString(), RegistryValueKind.String);
    }

    protected override void StoragePutText(String key, String val) {
      SetValue(key, val, RegistryValueKind.String);
    }

    /// <summary>
    /// Deletes the values only; the key and its subkeys, which are the child nodes, stay.
    /// </summary>
    protected override void StorageRemoveAllPreferencesFromNode() {
      using (RegistryKey key = OpenKey(true)) {
        if (key == null) return;
        foreach (String name in key.GetValueNames())
          key.DeleteValue(name);
      }
    }

    /// <summary>
    /// Removes the key together with all its child keys. Passing false means a key that is already
    /// gone is not an error.
    /// </summary>
    protected override void StorageRemoveNode() {
      BaseKey.DeleteSubKeyTree(keyPath, false);
    }

    protected override bool StorageRemovePreferenceFromNode(String key) {
      using (RegistryKey regKey = OpenKey(true)) {
        // Checking for the value first returns false, where DeleteValue would throw for a missing
        // name.
        if (regKey == null || regKey.GetValue(key) == null)
          return false;
        regKey.DeleteValue(key);
        return true;
      }
    }
  }
}

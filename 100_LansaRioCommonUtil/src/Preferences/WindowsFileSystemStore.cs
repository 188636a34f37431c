namespace LansaRio.Common.Util.Preferences {
  using System;

  /// <summary>
  /// Buffer implementation using windows file
  /// </summary>
  public sealed class WindowsFileSystemStore : BackingStore {
    /// <summary>
    /// A single shared store; the private constructor prevents other instances.
    /// </summary>
    static readonly WindowsFileSystemStore instance = new WindowsFileSystemStore();

    private WindowsFileSystemStore() {
    }

    public static WindowsFileSystemStore Instance {
      get {
	return instance;
      }
    }
    /// <summary>
    /// Get the user root node
    /// </summary>
    /// <returns>A new IPreferencesNode object representing the user root node</returns> 
    protected internal override IPreferencesNode GetUserRootNodeFromStorage() {
      // Returns the shared file-based user root node held by WindowsFilePreferencesNode.
      return WindowsFilePreferencesNode.WindowsFileUserRootNode;
    }
    /// <summary>
    /// Get the system root node
    /// </summary>
    /// <returns>A new IPreferencesNode object representing the system root node</returns>
    protected internal override IPreferencesNode GetSystemRootNodeFromStorage() {
      return WindowsFilePreferencesNode.WindowsFileSystemRootNode;
    }
  }
}

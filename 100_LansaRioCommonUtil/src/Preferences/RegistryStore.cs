namespace LansaRio.Common.Util.Preferences {
  using System;

  /// <summary>
  /// Buffer implementation using the windows registry
  /// </summary>
  public sealed class RegistryStore : BackingStore {
    /// <summary>
    /// A single shared store; the private constructor prevents other instances.
    /// </summary>
    static readonly RegistryStore instance = new RegistryStore();

    private RegistryStore() {
    }

    public static RegistryStore Instance {
      get {
	return instance;
      }
    }
    /// <summary>
    /// Get the user root node
    /// </summary>
    /// <returns>A new IPreferencesNode object representing the user root node</returns> 
    protected internal override IPreferencesNode GetUserRootNodeFromStorage() {
      // Returns the shared registry-based user root node held by RegistryPreferencesNode.
      return RegistryPreferencesNode.RegistryUserRootNode;
    }
    /// <summary>
    /// Get the system root node
    /// </summary>
    /// <returns>A new IPreferencesNode object representing the system root node</returns>
    protected internal override IPreferencesNode GetSystemRootNodeFromStorage() {
      return RegistryPreferencesNode.RegistrySystemRootNode;
    }
  }
}

using System;

internal unsafe partial class ManagedCallbacksContainer
{
  /// <summary>The native list manager of the session (087 hands it to its list views).</summary>
  public virtual IntPtr GetNativeListManager()
  {
    return (IntPtr)m_pSession->m_piListManager;
  }
}

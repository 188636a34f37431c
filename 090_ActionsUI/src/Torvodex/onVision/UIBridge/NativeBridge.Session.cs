namespace Torvodex.onVision.UIBridge
{
	public unsafe partial class NativeBridge
	{
		/// <summary>Hands the native session back to the application; a second call does nothing.</summary>
		private void ReleaseSession()
		{
			if (m_pSession != null)
			{
				m_pApplication->ReleaseSession(m_pSession);
				m_pSession = null;
			}
		}
	}
}

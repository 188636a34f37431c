using System.Runtime.InteropServices;
using Torvodex.onVision.Application;

/// <summary>
/// The managed session a native session was created for: the native session keeps it as a GCHandle
/// (the gcroot of the C++ bridge).
/// </summary>
internal static class COVSessionExtensions
{
	public static OVSession GetOVSession(this COVSession session)
	{
		return (OVSession)GCHandle.FromIntPtr(session.m_hOVSession).Target;
	}
}

/*
 * Creates the native application and session objects for a managed application and session, then
 * wires the session's list manager and database access.
 */
using System;
using System.Runtime.InteropServices;

namespace Torvodex.onVision.UIBridge
{
	public unsafe partial class NativeBridge : IDisposable
	{
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				ReleaseSession();
			}
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		private COVApplication* m_pApplication;
		private COVSession* m_pSession;
		public NativeBridge(Application.OVApplication pApplication, Application.OVSession pSession)
		{
			// Each GCHandle lives only across the native call that takes it and is freed right
			// after.
			GCHandle applicationHandle = GCHandle.Alloc(pApplication);
			IntPtr ptr = GCHandle.ToIntPtr(applicationHandle);
			m_pApplication = COVApplication.FromHandle(ptr.ToInt32());
			applicationHandle.Free();
			GCHandle sessionHandle = GCHandle.Alloc(pSession);
			IntPtr ptr2 = GCHandle.ToIntPtr(sessionHandle);
			COVSession* value = m_pApplication->CreateSession(ptr2.ToInt32());
			m_pSession = value;
			sessionHandle.Free();
			// The list manager is read from the new session's attribute cache before m_Attributes
			// is cleared; DB access is fetched only after the list manager is set.
			IListManager* iListManager = value->m_pAttributeCache->GetListManager();
			COVSession* covsession = m_pSession;
			covsession->m_Attributes = null;
			covsession->m_piListManager = iListManager;
			DBAccess.IDBAccess* iDBAccess = DBManager.GetDBAccess((IOVSession*)covsession);
			m_pSession->m_piDBAccess = iDBAccess;
		}
	}
}

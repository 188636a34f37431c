// Stand-in for the native (C++) types of the onVision client that the UI bridge (090) holds
// pointers to: the session and application objects of the native host, its list manager, database
// access, per-engine callbacks and action enums. The host itself is not rebuilt. The structs are plain
// unmanaged memory (Marshal.AllocHGlobal); the managed objects the host keeps are held as GCHandles,
// and the callbacks keep what the managed side hands them.
using System;
using System.Runtime.InteropServices;

/// <summary>The native list manager of a session.</summary>
[StructLayout(LayoutKind.Sequential)]
public struct IListManager
{
	private IntPtr m_pHost;
}

/// <summary>The attribute cache of a session; it owns the session's list manager.</summary>
[StructLayout(LayoutKind.Sequential)]
public unsafe struct CAttributeCache
{
	public IListManager* m_pListManager;

	public IListManager* GetListManager()
	{
		return m_pListManager;
	}
}

/// <summary>The session seen as the interface the database manager takes.</summary>
[StructLayout(LayoutKind.Sequential)]
public struct IOVSession
{
	private IntPtr m_vtable;
}

namespace DBAccess
{
	/// <summary>Database access of a session.</summary>
	[StructLayout(LayoutKind.Sequential)]
	public unsafe struct IDBAccess
	{
		public IOVSession* m_pSession;
	}
}

/// <summary>Hands out the database access of a session.</summary>
public static unsafe class DBManager
{
	public static DBAccess.IDBAccess* GetDBAccess(IOVSession* session)
	{
		DBAccess.IDBAccess* access = (DBAccess.IDBAccess*)NativeMemory.Alloc(sizeof(DBAccess.IDBAccess));
		access->m_pSession = session;
		return access;
	}
}

/// <summary>Callback of the print adaptation (area) checks of one engine.</summary>
[StructLayout(LayoutKind.Sequential)]
public struct IAdaptPrintCallback
{
	private IntPtr m_pEngine;
}

/// <summary>The state of the report an engine shows.</summary>
[StructLayout(LayoutKind.Sequential)]
public struct IReportStateBase
{
	private IntPtr m_pReport;
}

/// <summary>Events interface of a spreadsheet (what the engine calls on the managed side).</summary>
[StructLayout(LayoutKind.Sequential)]
public struct ISpreadsheetEvents
{
	private IntPtr m_vtable;
}

/// <summary>Keeps the managed events callback registered for a spreadsheet (as a GCHandle).</summary>
[StructLayout(LayoutKind.Sequential)]
public struct CSpreadsheetEvents
{
	public IntPtr m_hCallback;

	public void RegisterEventsCallback(object callback)
	{
		if (m_hCallback != IntPtr.Zero)
			GCHandle.FromIntPtr(m_hCallback).Free();
		m_hCallback = callback == null ? IntPtr.Zero : GCHandle.ToIntPtr(GCHandle.Alloc(callback));
	}

	/// <summary>The registered callback, or null.</summary>
	public object Callback
	{
		get { return m_hCallback == IntPtr.Zero ? null : GCHandle.FromIntPtr(m_hCallback).Target; }
	}
}

/// <summary>The events object of one spreadsheet; ISpreadsheetEvents is its first member.</summary>
[StructLayout(LayoutKind.Sequential)]
public struct SpreadsheetEventsCallback
{
	public ISpreadsheetEvents m_base;
	public CSpreadsheetEvents m_pEvents;
}

/// <summary>The native callback of one spreadsheet engine; it keeps the last choice of its actions menu.</summary>
[StructLayout(LayoutKind.Sequential)]
public struct ISpreadsheetCallback
{
	public int m_iLastMenuToken;
	public int m_iLastMenuSelection;

	public void OnJumpMenuClosed(int token, int selectedIndex)
	{
		m_iLastMenuToken = token;
		m_iLastMenuSelection = selectedIndex;
	}

	/// <summary>Enters the ids the engine's report refers to into the updater; an engine without a report refers to none.</summary>
	public bool GetReportDependencies(object updater)
	{
		return true;
	}

	/// <summary>Rewrites the report's references through the updater; an engine without a report has none to rewrite.</summary>
	public bool UpdateReportDependencies(object updater, bool generateNewObjectIDs)
	{
		return true;
	}

	/// <summary>The host's pick-list dialog; without a host the definition stays as it is.</summary>
	public void ShowPickListDialog(ref string definition, bool editMode)
	{
	}

	/// <summary>The number of colours in the engine's table.</summary>
	public int GetColorTableCount()
	{
		return 8;
	}

	/// <summary>A colour of the engine's table as 0x00BBGGRR: here the eight basic colours, repeated.</summary>
	public uint GetColorTableColor(int index)
	{
		switch (((index % 8) + 8) % 8)
		{
			case 0: return 0x000000;
			case 1: return 0xFFFFFF;
			case 2: return 0x0000FF;
			case 3: return 0x00FF00;
			case 4: return 0xFF0000;
			case 5: return 0x00FFFF;
			case 6: return 0xFF00FF;
			default: return 0xFFFF00;
		}
	}
}

/// <summary>A variable object of a spreadsheet (sheet, row, column, cell or range).</summary>
[StructLayout(LayoutKind.Sequential)]
public struct CSpreadsheetVariableObject
{
	public enum ESpreadsheetVariableObjectType
	{
		E_UNKNOWN,
		E_SHEET,
		E_ROW,
		E_COLUMN,
		E_CELL,
		E_RANGE
	}

	public ESpreadsheetVariableObjectType m_eType;
}

/// <summary>Callbacks of a floating toolbar; the host learns when its window was closed.</summary>
[StructLayout(LayoutKind.Sequential)]
public struct IToolbarCallbacks
{
	public int m_bClosed;

	public void OnToolbarClosed()
	{
		m_bClosed = 1;
	}
}

/// <summary>Callbacks of the sparkline toolbar; IToolbarCallbacks is its first member.</summary>
[StructLayout(LayoutKind.Sequential)]
public struct ISparklineToolbarCallbacks
{
	public IToolbarCallbacks m_base;
	public int m_iSparklineType;
	public int m_bDeleted;

	public void OnSparklineTypeChanged(int type)
	{
		m_iSparklineType = type;
	}

	public void OnDeleteSparkline()
	{
		m_bDeleted = 1;
	}
}

/// <summary>Callback of the KPI dialog.</summary>
[StructLayout(LayoutKind.Sequential)]
public struct IKpiDialogCallback
{
	private IntPtr m_pDialog;
}

/// <summary>The callbacks of the UI bridge for each engine; one spreadsheet and print callback per session here.</summary>
[StructLayout(LayoutKind.Sequential)]
public unsafe struct CUIBridgeCallbacks
{
	public ISpreadsheetCallback* m_pSpreadsheetCallback;
	public IAdaptPrintCallback* m_pAdaptPrintCallback;

	public ISpreadsheetCallback* GetSpreadsheetCallback(uint idEngine)
	{
		return m_pSpreadsheetCallback;
	}

	public IAdaptPrintCallback* GetAdaptPrintCallback(uint idEngine)
	{
		return m_pAdaptPrintCallback;
	}

	/// <summary>The host's HTML export of a spreadsheet; this host has no exporter, so nothing is written.</summary>
	public bool ExportReportToHtml(IntPtr spreadsheet, out string result)
	{
		result = null;
		return false;
	}
}

/// <summary>
/// A native session: created by COVApplication.CreateSession for a managed session (kept as a
/// GCHandle in m_hOVSession), with its attribute cache, list manager, database access and callbacks.
/// </summary>
[StructLayout(LayoutKind.Sequential)]
public unsafe struct COVSession
{
	public IOVSession m_base;
	public COVApplication* m_pApplication;
	public IntPtr m_hOVSession;
	public CAttributeCache* m_pAttributeCache;
	public void* m_Attributes;
	public IListManager* m_piListManager;
	public DBAccess.IDBAccess* m_piDBAccess;
	public CUIBridgeCallbacks* m_pIDBridgeCallbacks;

	public COVApplication* GetApplication()
	{
		return m_pApplication;
	}
}

/// <summary>The native application: made from a managed application's handle; it creates and releases sessions.</summary>
[StructLayout(LayoutKind.Sequential)]
public unsafe struct COVApplication
{
	public IntPtr m_hOVApplication;

	/// <summary>A native application for the managed object behind the handle (which it keeps alive itself).</summary>
	public static COVApplication* FromHandle(int handle)
	{
		COVApplication* app = Alloc<COVApplication>();
		app->m_hOVApplication = GCHandle.ToIntPtr(GCHandle.Alloc(GCHandle.FromIntPtr(new IntPtr(handle)).Target));
		return app;
	}

	/// <summary>A native session for the managed session behind the handle.</summary>
	public COVSession* CreateSession(int sessionHandle)
	{
		COVSession* session = Alloc<COVSession>();
		fixed (COVApplication* self = &this)
		{
			// Callers hold the application by pointer, so its address stays put.
			session->m_pApplication = self;
		}
		session->m_hOVSession = GCHandle.ToIntPtr(GCHandle.Alloc(GCHandle.FromIntPtr(new IntPtr(sessionHandle)).Target));
		session->m_pAttributeCache = Alloc<CAttributeCache>();
		session->m_pAttributeCache->m_pListManager = Alloc<IListManager>();
		session->m_Attributes = session->m_pAttributeCache;
		session->m_pIDBridgeCallbacks = Alloc<CUIBridgeCallbacks>();
		session->m_pIDBridgeCallbacks->m_pSpreadsheetCallback = Alloc<ISpreadsheetCallback>();
		session->m_pIDBridgeCallbacks->m_pAdaptPrintCallback = Alloc<IAdaptPrintCallback>();
		return session;
	}

	/// <summary>Frees a session made by CreateSession and lets its managed session go.</summary>
	public void ReleaseSession(COVSession* session)
	{
		if (session == null)
			return;
		if (session->m_hOVSession != IntPtr.Zero)
			GCHandle.FromIntPtr(session->m_hOVSession).Free();
		NativeMemory.Free(session->m_pAttributeCache->m_pListManager);
		NativeMemory.Free(session->m_pAttributeCache);
		NativeMemory.Free(session->m_pIDBridgeCallbacks->m_pSpreadsheetCallback);
		NativeMemory.Free(session->m_pIDBridgeCallbacks->m_pAdaptPrintCallback);
		NativeMemory.Free(session->m_pIDBridgeCallbacks);
		if (session->m_piDBAccess != null)
			NativeMemory.Free(session->m_piDBAccess);
		NativeMemory.Free(session);
	}

	private static T* Alloc<T>() where T : unmanaged
	{
		T* p = (T*)NativeMemory.Alloc(sizeof(T));
		*p = default(T);
		return p;
	}
}

/// <summary>Zeroed native memory (Marshal's HGlobal heap).</summary>
internal static unsafe class NativeMemory
{
	public static void* Alloc(int size)
	{
		return (void*)Marshal.AllocHGlobal(size);
	}

	public static void Free(void* p)
	{
		Marshal.FreeHGlobal((IntPtr)p);
	}
}

namespace Actions
{
	/// <summary>The engine's kinds of actions.</summary>
	public struct ActionTypes
	{
		public enum Enum
		{
			E_NONE,
			E_DATASET,
			E_FORMULA,
			E_SCRIPT,
			E_REPORT,
			E_IMAGEFILE,
			E_MACRO,
			E_FORMAT,
			E_WEBMENU
		}
	}

	/// <summary>The engine's holders of actions.</summary>
	public struct ActionHolders
	{
		public enum Enum
		{
			E_NONE,
			E_OUTSIDE,
			E_DIMENSION,
			E_WRRANGE,
			E_JOIN
		}
	}
}

/// <summary>The host's callback of an embedded script editor: it keeps the last mouse, key and command event and answers whether the script may be edited.</summary>
[StructLayout(LayoutKind.Sequential)]
public struct IScriptCallback
{
	public int m_bReadOnly;
	public int m_iLastX;
	public int m_iLastY;
	public int m_iLastButton;
	public int m_iLastKey;
	public int m_iLastCommand;

	public void OnMouseDown(int x, int y, int button)
	{
		m_iLastX = x;
		m_iLastY = y;
		m_iLastButton = button;
	}

	public void OnKeyDown(int keyData)
	{
		m_iLastKey = keyData;
	}

	public bool CanEdit()
	{
		return m_bReadOnly == 0;
	}

	public void OnCommand(int command)
	{
		m_iLastCommand = command;
	}
}

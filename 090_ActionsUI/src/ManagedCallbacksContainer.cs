/*
 * Registers itself with the managed application as its native, spreadsheet-retriever, calculation
 * and dialog callback, and keeps one SpreadsheetCallback per engine id. OnCreateSpreadsheet wraps
 * a native callback, stores it under its EngineID and returns the wrapper's events pointer.
 * GetSpreadsheetCallback looks the wrapper up, and OnDestroySpreadsheet destroys and removes it,
 * so for each id the create call must come before any lookup or destroy.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using Torvodex.onVision.Application;
using Torvodex.Reporting.ObjectModel.onVision;
using Torvodex.Reporting.ObjectModel.onVision.Engine;
using Torvodex.Reporting.Base;

internal unsafe partial class ManagedCallbacksContainer : INativeCallback, ISpreadsheetCallbackRetriever, ICalculationCallback, IDialogCallback, IDisposable {
  private COVSession* m_pSession;
  private CUIBridgeCallbacks* m_pUCallbacks;
  /// <summary>
  /// Keyed by an EngineID built from the native uint id; lookups rely on two EngineIDs made from
  /// the same id comparing equal.
  /// </summary>
  private Dictionary<Torvodex.Reporting.Base.EngineID, SpreadsheetCallback> m_pSpreadsheetCallbacks;
  private IReportBase loadedReport;
  private IReportContext loadedReportContext;
  private ValueType lastReportContextTimeStamp;

	#region MethodsAndProperties

  //////////////////////////////////////////////////////////////////////////
  public void ResetTimeStamp()
  {
    lastReportContextTimeStamp = null;
  }

  public ISpreadsheetEvents* OnCreateSpreadsheet(UInt32 id, ISpreadsheetCallback* pCallback)
  {
    SpreadsheetCallback spreadsheetCallback = new SpreadsheetCallback(m_pSession->GetOVSession(), pCallback);
    EngineID engine = new EngineID(id);
    // Dictionary.Add throws ArgumentException if a spreadsheet with this id is already registered.
    m_pSpreadsheetCallbacks.Add(engine, spreadsheetCallback);
    return spreadsheetCallback.Events();
  }

  public void OnDestroySpreadsheet(UInt32 id)
  {
    EngineID engine = new EngineID(id);
    // The indexer throws KeyNotFoundException for an unknown id; Destroy runs before the entry is
    // removed.
    m_pSpreadsheetCallbacks[engine].Destroy();
    EngineID key = new EngineID(id);
    m_pSpreadsheetCallbacks.Remove(key);
  }

  public virtual IntPtr GetNativeSession()
  {
    return (IntPtr)m_pSession;
  }

  public virtual IntPtr GetNativeApplication()
  {
    return (IntPtr)m_pSession->GetApplication();
  }

  public virtual Torvodex.onVision.Application.ISpreadsheetCallback GetSpreadsheetCallback(EngineID engine)
  {
    return m_pSpreadsheetCallbacks[engine];
  }

  /// <summary>
  /// Marshalled as a single byte for native callers.
  /// </summary>
  [return: MarshalAs(UnmanagedType.U1)]
  public virtual bool ShowDatabaseSetings()
  {
    return false;
  }

	#endregion // Methods

	#region PrivateTypes

  //////////////////////////////////////////////////////////////////////////
  private enum EContextResult
  {
    InvalidContext = 0,
    FakeContext = 1,
    GlobalContext = 2,
    ReportContext = 3,
  };

	#endregion // PrivateTypes

	#region Destructors

  protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
  {
  }

  public void Dispose()
  {
    Dispose(true);
    GC.SuppressFinalize(this);
  }

	#endregion // Destructors

	#region Constructors

  //////////////////////////////////////////////////////////////////////////
  public ManagedCallbacksContainer(COVSession* pSession, CUIBridgeCallbacks* pUCallbacks)
  {
    m_pSession = pSession;
    m_pUCallbacks = pUCallbacks;
    m_pSpreadsheetCallbacks = new Dictionary<Torvodex.Reporting.Base.EngineID, SpreadsheetCallback>();
    loadedReport = null;
    loadedReportContext = null;
    lastReportContextTimeStamp = null;

    // Setup application callbacks
    m_pSession->GetOVSession().Application.Callbacks.Init(this, this, this, this);
  }

	#endregion // Constructors	
} // class ManagedCallbacksContainer

/*
 * Hosts a sparkline toolbar inside the form managed by ToolbarHelper. The constructor only stores
 * the native callbacks, session and engine context. onCreateForm then builds the SparklineToolbar,
 * subscribes the model-changed and delete handlers and sizes the form to the toolbar, while
 * onClosedForm and Dispose(true) both call DeleteToolbar.
 */
namespace Sparklines {
  using Torvodex.onVision.Application;
  using Torvodex.onVision.SpreadsheetDialogs.Sparklines;
  using Torvodex.Reporting.ObjectModel.onVision.Engine;
  using Torvodex.Reporting.Base;
  using SpreadsheetToolbar;
  using System;
  using System.Runtime.ExceptionServices;
  using System.Runtime.InteropServices;

  internal unsafe partial class SparklineHelper : ToolbarHelper, ISparklineToolBarCallbacks {
    private ISparklineToolbarCallbacks* _callbacks;
    private SparklineToolbar _toolbar;
    private COVSession* _session;
    private Torvodex.Reporting.Base.EngineContextID _engineContextID;
    private EventHandler<SparklineGroupEventArgs> _modelChanged;
    private EventHandler _sparklineDelete;

    public SparklineHelper(ISparklineToolbarCallbacks* callbacks, COVSession* session, EngineContextID engineContextID)
      : base((IToolbarCallbacks*)callbacks)
    {
      // Set to true only after every assignment, so if one of them throws, the finally block
      // disposes the base object.
      bool disposing = false;
      try
      {
        _callbacks = callbacks;
        _session = session;
        _engineContextID = engineContextID;
        _toolbar = null;
        _modelChanged = null;
        _sparklineDelete = null;
        disposing = true;
      }
      finally
      {
        // Dispose if something went wrong in the constructor
        if (!disposing)
        {
          base.Dispose(true);
        }
      }
    }

    public override void onCreateForm()
    {
      // The handlers are kept in fields so the same delegate instances stay reachable after
      // subscription.
      _modelChanged = new EventHandler<SparklineGroupEventArgs>(OnModelChanged);
      _sparklineDelete = new EventHandler(OnDeleteSparkline);

      OVSession ovses = _session->GetOVSession();
      _toolbar = new SparklineToolbar(this, ovses, _engineContextID);
      _toolbar.SparklineModelChanged += _modelChanged;
      _toolbar.DeleteSparkline += _sparklineDelete;

      getForm().Controls.Add(_toolbar);
      getForm().ClientSize = _toolbar.Size;
    }

    public override void onClosedForm()
    {
      DeleteToolbar();
    }

    public SparklineToolbar getToolbar()
    {
      return _toolbar;
    }

    [HandleProcessCorruptedStateExceptions]
    protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      if (disposing)
      {
        // The base is disposed in finally, so ToolbarHelper still releases its form even when
        // DeleteToolbar throws.
        try
        {
          DeleteToolbar();
        }
        finally
        {
          base.Dispose(true);
        }
      }
      else
      {
        // On the finalizer path there is no toolbar cleanup, only the base call.
        base.Dispose(false);
      }
    }
  }
}

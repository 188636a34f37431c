namespace Torvodex.onVision.ObjectModel
{
  using Torvodex.List.Executor;

  /// <summary>
  /// The callbacks of the onVision host (the native client) that the application hands on to
  /// its sessions.
  /// </summary>
  public interface IOVApplicationCallbacks
  {
    Torvodex.onVision.Application.INativeCallback Native { get; }
    Torvodex.onVision.Application.IDialogCallback Dialogs { get; }
    void Init(Torvodex.onVision.Application.INativeCallback native, Torvodex.onVision.Application.ISpreadsheetCallbackRetriever retriever, Torvodex.onVision.Application.ICalculationCallback calculation, Torvodex.onVision.Application.IDialogCallback dialogs);
    Torvodex.onVision.Application.ISpreadsheetCallback GetSpreadsheetCallback(Torvodex.Reporting.Base.EngineID engine);
  }

  /// <summary>Hands the list executors' calls on to the host's callbacks.</summary>
  public sealed class ListExecutorCallback : IListExecutorCallback
  {
    private readonly IOVApplicationCallbacks callbacks;

    public ListExecutorCallback(IOVApplicationCallbacks callbacks)
    {
      this.callbacks = callbacks;
    }

    public IOVApplicationCallbacks Callbacks
    {
      get { return callbacks; }
    }
  }
}

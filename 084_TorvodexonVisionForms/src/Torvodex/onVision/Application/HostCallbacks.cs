namespace Torvodex.onVision.Application
{
  using System;
  using Torvodex.onVision.Forms.Colors;
  using Torvodex.Reporting.Base;
  using Torvodex.Reporting.ObjectModel;
  using Torvodex.Reporting.ObjectModel.onVision;

  /// <summary>Calls into the spreadsheet engine of one engine id (the host's bridge implements it).</summary>
  public interface ISpreadsheetCallback
  {
    void RegisterEventsCallback(ISpreadsheetEventsCallback callback);
    void ShowPickListDialog(ref string definition, bool editMode);
    IColorTable GetColorTable(EngineContextID context);
    bool GetReportDependencies(Torvodex.Common.ObjectModel.ContextObjectIDManager updater);
    bool UpdateReportDependencies(Torvodex.Common.ObjectModel.ContextObjectIDManager updater, bool generateNewObjectIDs);
  }

  /// <summary>Events of a spreadsheet engine that the managed side receives.</summary>
  public interface ISpreadsheetEventsCallback
  {
  }

  /// <summary>The native objects of the host session.</summary>
  public interface INativeCallback
  {
    IntPtr GetNativeSession();
    IntPtr GetNativeApplication();
    IntPtr GetNativeListManager();
  }

  /// <summary>Hands out the spreadsheet callback of an engine.</summary>
  public interface ISpreadsheetCallbackRetriever
  {
    ISpreadsheetCallback GetSpreadsheetCallback(EngineID engine);
  }

  /// <summary>Calculation calls of the host.</summary>
  public interface ICalculationCallback
  {
  }

  /// <summary>Dialogs the native host shows.</summary>
  public interface IDialogCallback
  {
    bool ShowDatabaseSetings();
    bool ExportReportToHtml(IntPtr spreadsheet, TaskExportOptions options, out string result);
  }
}

namespace Torvodex.onVision.ObjectModel
{
  using Torvodex.onVision.Application;
  using Torvodex.Reporting.Base;

  /// <summary>
  /// The host's callbacks as the application keeps them: the native bridge fills them once per
  /// session with Init.
  /// </summary>
  public sealed class OVApplicationCallbacks : IOVApplicationCallbacks
  {
    private ISpreadsheetCallbackRetriever retriever;

    public INativeCallback Native { get; private set; }
    public ICalculationCallback Calculation { get; private set; }
    public IDialogCallback Dialogs { get; private set; }

    public void Init(INativeCallback native, ISpreadsheetCallbackRetriever retriever, ICalculationCallback calculation, IDialogCallback dialogs)
    {
      Native = native;
      this.retriever = retriever;
      Calculation = calculation;
      Dialogs = dialogs;
    }

    /// <summary>The callback of the engine; null before Init.</summary>
    public ISpreadsheetCallback GetSpreadsheetCallback(EngineID engine)
    {
      return retriever == null ? null : retriever.GetSpreadsheetCallback(engine);
    }
  }
}

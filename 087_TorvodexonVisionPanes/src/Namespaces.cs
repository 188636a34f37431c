// Namespaces the files import that hold no type they use.
namespace Torvodex.DWCommon.ObjectModel { }
namespace AlnoLix.ObjectModels.Scripting.Interfaces { }
namespace Torvodex.onVision.Panes.ReportBookExecution { }
namespace Torvodex.Reporting.ObjectModel.onVision.Schedule { }
namespace Torvodex.Reporting.ObjectModel.onVision.Scripting { }

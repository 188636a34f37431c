// The namespaces the files import that hold no class of their own.
namespace Agora.ReportDesk.GUI.Console.Data { }
namespace Agora.ReportDesk.GUI.Console.Forms.FilterControls { }
namespace Agora.Console.Configuration { }

// Namespaces that OpenSaveAsDialog.Views.cs imports but takes no type from and that no part holds (the
// dialog's logging, settings, control exceptions, security model and tree-node versions); declared
// here so that its using directives resolve. (Agora.Gateway comes from 018.)
namespace Torvodex.Reporting.Common.Logging { }
namespace Torvodex.Reporting.Forms.Properties { }
namespace Torvodex.Reporting.Controls.Exceptions { }
namespace Torvodex.Reporting.Security.ObjectModel { }
namespace AlnoLix.Tree.Node.V2 { }

// Namespaces the files import of which they use no type (yet).
// (Torvodex.Reporting.Panes.Events: Events/PaneEvents.cs)
namespace Torvodex.Reporting.Common.Util { }
namespace Torvodex.Reporting.Common.Diagnostics.Exceptions { }
namespace Torvodex.Reporting.Panes.DatabasePane.Nodes { }
namespace Torvodex.Reporting.Common.Resources { }

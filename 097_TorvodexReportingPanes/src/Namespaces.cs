// Namespaces the files import of which they use no type (yet).
namespace Torvodex.Reporting.Panes.Events { }
namespace Torvodex.Reporting.Common.Util { }
namespace Torvodex.Reporting.Common.Diagnostics.Exceptions { }
namespace Torvodex.Reporting.Panes.DatabasePane.Nodes { }
namespace Torvodex.Reporting.Common.Resources { }

// Namespaces the files import of which they use no type (yet).
namespace Torvodex.Reporting.CommonObjectModel { }
namespace Torvodex.Reporting.OlapObjectManagement { }
namespace Torvodex.Olap.ObjectModel.Tools { }
namespace Torvodex.Reporting.OlapObjectModel.Trees { }
namespace Torvodex.Reporting.Executor { }
namespace Torvodex.Reporting.DatabaseObjectModel.List { }
namespace Dorveren.Reporting.DataProviderInterfaces { }

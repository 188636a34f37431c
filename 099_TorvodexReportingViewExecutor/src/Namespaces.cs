// A namespace the view executor imports and uses nothing of: declared empty so the import stands.
namespace Torvodex.Reporting.DatabaseObjectModel.Olap.Sql { }

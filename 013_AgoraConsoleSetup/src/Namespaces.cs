// SetupTreeItem.cs imports this namespace; the console library (012) holds its types in Agora.Console.
namespace Agora.Console.Library { }

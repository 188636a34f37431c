// Missing from the tree: the snap-in's shared namespace that the wizard pages import.
namespace AlnoLix.Admin.Snapin.Shared
{
}

namespace Torvodex.Common.Resources
{
	// Imported beside AlnoLix.Resource by the snap-in's files; no type of it is used.
}

using AlnoLix.ObjectModel;
using AlnoLix.Tree;

namespace AlnoLix.ObjectModel
{
    /// <summary>
    /// Event argument for repository object events.
    /// </summary>
    public sealed class ProjectEventArgs : AddedEventArgs<IProject>
    {
		/// <summary>
		/// Constructs repository object event argument.
		/// </summary>
		/// <param name="project">repository object</param>
		internal ProjectEventArgs(IProject project) : base(project) { }
    }
}

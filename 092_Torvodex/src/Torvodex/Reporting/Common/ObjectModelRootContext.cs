using Torvodex.Common.Controls;

namespace Torvodex.Reporting.Common
{
	/// <summary>
	/// The root an application connection hangs from is the application itself: where it is also the
	/// application's context, its messages are reached through the root (connection.Parent.Messages).
	/// </summary>
	public static class ObjectModelRootContext
	{
		extension(IObjectModelRoot root)
		{
			public IApplicationMessages Messages
			{
				get { return ((IApplicationContext)root).Messages; }
			}

			public System.Windows.Forms.IWin32Window MainWindow
			{
				get { return ((IApplicationContext)root).MainWindow; }
			}

			public IApplicationHelp ApplicationHelp
			{
				get { return ((IApplicationContext)root).ApplicationHelp; }
			}
		}
	}
}

namespace AlnoLix.ObjectModel
{
	/// <summary>A repository object with a name (a folder, report or catalog that permissions are inherited from).</summary>
	public interface INamedRepositoryObject : IRepositoryObject
	{
		string Name { get; }
	}
}

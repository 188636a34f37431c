using System;
using AlnoLix.ObjectModel;

namespace DWCore.Services
{
	/// <summary>Switches the version history of a report catalog on the repository server.</summary>
	public interface IHistoryAdministration
	{
		bool IsHistoryEnabled(object catalog);
		void EnableHistory(object catalog);
		void DisableHistory(object catalog);
	}
}

namespace DWCore.ObjectModel
{
	public static class ServiceExtensions
	{
		/// <summary>A service of the repository connection, or null where it offers none of that kind.</summary>
		public static T Service<T>(this ICOSConnection connection) where T : class
		{
			IServiceProvider provider = connection as IServiceProvider;
			return provider == null ? null : provider.GetService(typeof(T)) as T;
		}
	}
}

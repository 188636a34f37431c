/*
 * Declares how preferences are loaded: a BackingStore yields the user and system root nodes.
 * IsolatedStorageUserStore is a single shared instance that serves the isolated-storage user root
 * and rejects system-wide preferences.
 */
using System;

namespace LansaRio.Common.Util.Preferences {
	public abstract class BackingStore {

		protected BackingStore() { }

		protected internal abstract IPreferencesNode GetUserRootNodeFromStorage();
		protected internal abstract IPreferencesNode GetSystemRootNodeFromStorage();

	}

	public class IsolatedStorageUserStore : BackingStore {

		/// <summary>
		/// Created by the static initializer; the private constructor leaves Instance as the only
		/// object.
		/// </summary>
		private static readonly IsolatedStorageUserStore instance = new IsolatedStorageUserStore();

		#region Singleton stuff
		private IsolatedStorageUserStore() { }

		public static IsolatedStorageUserStore Instance { 
			get { return instance; }
		}
		#endregion

		protected internal override IPreferencesNode GetUserRootNodeFromStorage() {
			return IsolatedStoragePreferencesNode.ISUserRootNode;
		}

		protected internal override IPreferencesNode GetSystemRootNodeFromStorage() {
			throw new NotSupportedException("Isolated storage does not support system-wide preferences root.");
		}

	}
}

using System;
using LansaRio.Common.Util.Preferences.Event;

namespace LansaRio.Common.Util.Preferences
{
	/// <summary>
	/// Handles ChildNodeAdded / ChildNodeRemoved of a preferences node.
	/// </summary>
	public delegate void ChildNodeEventHandler(object sender, ChildNodeEventArgs e);

	/// <summary>
	/// Handles PreferenceChanged of a preferences node; a null NewValue marks a removal.
	/// </summary>
	public delegate void PreferenceChangeEventHandler(object sender, PreferenceChangeEventArgs e);

	/// <summary>
	/// A node in a hierarchy of preferences ("/" separated paths), holding typed key/value pairs
	/// in a backing store. AbstractPreferencesNode implements it for each store.
	/// </summary>
	public interface IPreferencesNode
	{
		string AbsolutePath { get; }
		string[] ChildrenNames { get; }
		IPreferencesNode[] Children { get; }
		IPreferencesNode Root { get; }
		IPreferencesNode Parent { get; }
		bool IsSystemNode { get; }
		string Name { get; }
		string[] Keys { get; }

		void RemoveAllPreferences();
		IPreferencesNode GetNodeForPath(string pathName);
		bool NodeExists(string pathName);
		void SynchronizeWithStore();
		void RemoveNode();
		bool RemovePreference(string key);

		bool GetBoolean(string key, bool def);
		byte[] GetByteArray(string key, byte[] def);
		double GetDouble(string key, double def);
		float GetSingle(string key, float def);
		int GetInt32(string key, int def);
		long GetInt64(string key, long def);
		decimal GetDecimal(string key, decimal def);
		string GetString(string key, string def);
		object GetSerializedObject(string key, Type type, object def);

		object this[string key] { set; }

		event ChildNodeEventHandler ChildNodeAdded;
		event ChildNodeEventHandler ChildNodeRemoved;
		event PreferenceChangeEventHandler PreferenceChanged;
	}
}

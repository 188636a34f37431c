namespace Torvodex.Common.Tools.CliTools.Registry
{
	/// <summary>
	/// A key under which a command-line item is registered.
	/// </summary>
	public interface IRegistryKey
	{
		string AsString { get; }
	}
}

using System;
using System.Data;
using AlnoLix.Global;

namespace AlnoLix.ServerAPI.Database
{
	/// <summary>
	/// A range of repository database versions served by one build of the sign-on providers.
	/// </summary>
	public interface ISsoProviderVersion
	{
		string Name { get; }
		string SourceFolder { get; }
		Version ClrVersion { get; }
		bool BelongsTo(DatabaseVersion version);
	}

	/// <summary>
	/// The interface version of a repository database.
	/// </summary>
	public interface IDatabaseInterfaceInfo
	{
		Version Version { get; }
	}
}

namespace AlnoLix.ServerAPI.Provider
{
	/// <summary>
	/// Reads and writes a large binary column of one row in chunks.
	/// </summary>
	public interface IDatabaseLOB : IDisposable
	{
		void InitConnection(string connectionstring);
		void InitConnection(IDbConnection connection);
		void SetMaxChunkSizeForRead(int size);
		bool InitRead(string tablename, string lobfieldname, string primaryquery);
		Int64 GetReadLength();
		byte[] ReadCunk();
		bool InitWrite(string tablename, string lobfieldname, string primaryquery);
		int WriteChunk(byte[] data);
		void Close();
	}
}

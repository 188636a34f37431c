/*
 * Wraps System.Version so that a database version always has four parts. Versions compare part by
 * part in the order major, minor, build, revision, and any version sorts above null.
 */
using System;

namespace AlnoLix.Global
{
	/// <summary>
	/// Version of a repository database (major.minor.build.revision), ordered part by part.
	/// </summary>
	public class DatabaseVersion : IComparable<DatabaseVersion>
	{
		private readonly Version _version;

		public DatabaseVersion(int major, int minor, int build, int revision)
		{
			_version = new Version(major, minor, build, revision);
		}

		public DatabaseVersion(Version version)
		{
			// System.Version stores a missing build or revision as -1. Clamping to 0 makes new
			// Version(1, 4) equal to 1.4.0.0.
			_version = new Version(version.Major, version.Minor, Math.Max(version.Build, 0), Math.Max(version.Revision, 0));
		}

		public int CompareTo(DatabaseVersion other)
		{
			// Any instance is greater than null; v.CompareTo(null) returns 1.
			return ReferenceEquals(other, null) ? 1 : _version.CompareTo(other._version);
		}

		public override bool Equals(object obj)
		{
			var other = obj as DatabaseVersion;
			return other != null && _version.Equals(other._version);
		}

		public override int GetHashCode()
		{
			return _version.GetHashCode();
		}

		public override string ToString()
		{
			return _version.ToString();
		}
	}
}

/*
 * Holds a repository database's name, description, provider type and connection string. It writes
 * them as a Database XML element and reads them back from an element the caller has already
 * selected. It copies them and compares them field by field.
 */
using Torvodex.Common.Tools.Xml;

namespace AlnoLix.Tools.Configuration
{
	/// <summary>
	/// The database a repository registration points at.
	/// </summary>
	public class Database : IRepositoryDatabase
	{
		public string Name { get; set; }
		public string Description { get; set; }
		public DatabaseProviderType Type { get; set; }
		public string ConnectionString { get; set; }

		internal Database DeepCopy()
		{
			return new Database { Name = Name, Description = Description, Type = Type, ConnectionString = ConnectionString };
		}

		internal void Save(XmlBuilder builder)
		{
			builder.BeginElement("Database");
			builder.AddElement<string>("Name", Name);
			builder.AddElement<string>("Description", Description);
			builder.AddElement<DatabaseProviderType>("Type", Type);
			builder.AddElement<string>("ConnectionString", ConnectionString);
			builder.EndElement();
		}

		/// <summary>
		/// Reads the selected Database element.
		/// </summary>
		internal void Load(XmlLoader loader)
		{
			loader.ReadElement<string>("Name", value => Name = value);
			loader.ReadElement<string>("Description", value => Description = value);
			loader.ReadElement<DatabaseProviderType>("Type", value => Type = value);
			loader.ReadElement<string>("ConnectionString", value => ConnectionString = value);
		}

		public override bool Equals(object obj)
		{
			var other = obj as Database;
			// Strings compare ordinally and case-sensitively, so names differing only in case make
			// two databases unequal.
			return other != null && Name == other.Name && Description == other.Description && Type == other.Type && ConnectionString == other.ConnectionString;
		}

		public override int GetHashCode()
		{
			// Only Name is hashed, and Equals also requires Name to match, so equal databases hash
			// alike; a null Name hashes as the empty string.
			return (Name ?? string.Empty).GetHashCode();
		}

		public static bool operator ==(Database a, Database b)
		{
			// Two nulls are equal, and a null left side against an object is unequal. Otherwise
			// Equals decides, and its as cast gives false for a null right side.
			return ReferenceEquals(a, null) ? ReferenceEquals(b, null) : a.Equals(b);
		}

		public static bool operator !=(Database a, Database b)
		{
			return !(a == b);
		}
	}
}

/*
 * Copies one repository row between databases through an XML file. Export reads the row by ID from
 * the source provider, writes the header through ObjectReplicationInformation.Write plus one
 * Column element per non-null value, and saves the file. Import reads the header back through
 * LoadInfo, checks the object type and whether the object exists in the target, maps the columns
 * onto the target schema by name and writes the row. SetSourceConnection must be called before
 * Export and SetTargetConnection before Import, since the providers are null until then.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Xml;
using AlnoLix.ServerAPI.Data;
using AlnoLix.Tools.Configuration;

namespace AlnoLix.Replication
{
	/// <summary>
	/// Header of a replication (export) file: which object it holds and how to import it.
	/// </summary>
	public class ObjectReplicationInformation
	{
		public ObjectReplicationInformation()
		{
			SchemaDB = string.Empty;
			// Defaults the build version to the version of the assembly holding this class, so an
			// export records which build wrote it.
			COSBuildVersion = typeof(ObjectReplicationInformation).Assembly.GetName().Version.ToString();
		}

		public ObjectReplicationInformation(bool forceUpdate, Guid objectID, string objectType, string additionalComment)
			: this()
		{
			ForceUpdate = forceUpdate;
			ObjectID = objectID;
			ObjectType = objectType;
			AdditionalComment = additionalComment;
			// Only these constructors and LoadInfo set this flag; the parameterless constructor
			// leaves it false, which Import treats as a file without a header.
			ContainsInformation = true;
		}

		public ObjectReplicationInformation(bool forceUpdate, Guid objectID, string objectType, string objectName, string additionalComment)
			: this(forceUpdate, objectID, objectType, additionalComment)
		{
			ObjectName = objectName;
		}

		public bool ForceUpdate { get; set; }
		public Guid ObjectID { get; set; }
		public string ObjectType { get; set; }
		public string ObjectName { get; set; }
		public string AdditionalComment { get; set; }
		public DateTime LastTimestamp { get; set; }
		public string SchemaDB { get; set; }
		public string COSBuildVersion { get; set; }
		public bool ContainsInformation { get; private set; }

		internal void Write(XmlElement e)
		{
			e.SetAttribute("ObjectType", ObjectType);
			// The Guid is written upper-cased, and null strings are written as empty attributes.
			e.SetAttribute("ObjectID", ObjectID.ToString().ToUpper());
			e.SetAttribute("ObjectName", ObjectName ?? string.Empty);
			e.SetAttribute("ForceUpdate", ForceUpdate ? "true" : "false");
			e.SetAttribute("AdditionalComment", AdditionalComment ?? string.Empty);
			// The round-trip "o" format keeps the DateTime kind, matching the RoundtripKind parse
			// in LoadInfo.
			e.SetAttribute("LastTimestamp", LastTimestamp.ToString("o", CultureInfo.InvariantCulture));
			e.SetAttribute("SchemaDB", SchemaDB ?? string.Empty);
			e.SetAttribute("COSBuildVersion", COSBuildVersion ?? string.Empty);
		}

		/// <summary>Reads the header of a replication file.</summary>
		public static ObjectReplicationInformation LoadInfo(string filename)
		{
			XmlDocument doc = new XmlDocument();
			doc.Load(filename);
			XmlElement e = doc.DocumentElement;
			ObjectReplicationInformation info = new ObjectReplicationInformation();
			// A missing root, another root name or no ObjectID attribute yields an instance with
			// ContainsInformation false instead of an exception.
			if (e == null || e.LocalName != ObjectReplication.ROOT || !e.HasAttribute("ObjectID"))
				return info;
			info.ObjectType = e.GetAttribute("ObjectType");
			// A malformed ObjectID or LastTimestamp text makes the Guid constructor or
			// DateTime.Parse throw.
			info.ObjectID = new Guid(e.GetAttribute("ObjectID"));
			info.ObjectName = e.GetAttribute("ObjectName");
			info.ForceUpdate = e.GetAttribute("ForceUpdate") == "true";
			info.AdditionalComment = e.GetAttribute("AdditionalComment");
			info.LastTimestamp = DateTime.Parse(e.GetAttribute("LastTimestamp"), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
			info.SchemaDB = e.GetAttribute("SchemaDB");
			info.COSBuildVersion = e.GetAttribute("COSBuildVersion");
			info.ContainsInformation = true;
			return info;
		}
	}

	/// <summary>
	/// Exports the row of a repository object to a file and imports it into another repository.
	/// </summary>
	public class ObjectReplication
	{
		internal const string ROOT = "ObjectReplication";
		private DWDataProvider m_Source;
		private DWDataProvider m_Target;

		public void SetSourceConnection(string connString, DatabaseProviderType connType)
		{
			m_Source = new DWDataProvider(connString, null);
		}

		public void SetTargetConnection(string connString, DatabaseProviderType connType)
		{
			m_Target = new DWDataProvider(connString, null);
		}

		public bool Export(string objectType, Guid objectID, string exportFile)
		{
			return Export(new ObjectReplicationInformation(false, objectID, objectType, string.Empty), exportFile);
		}

		public bool Export(ObjectReplicationInformation info, string exportFile)
		{
			// Only the first row of the result is exported; an empty result makes Export return
			// false without writing a file.
			DataTable dt = m_Source.SelectObject(info.ObjectType, "ID", info.ObjectID);
			if (dt.Rows.Count == 0)
				return false;
			// The export time is set on the caller's info object, so the caller sees it
			// afterwards.
			info.LastTimestamp = DateTime.Now;
			XmlDocument doc = new XmlDocument();
			XmlElement root = doc.CreateElement(ROOT);
			doc.AppendChild(root);
			info.Write(root);
			XmlElement row = doc.CreateElement("Row");
			root.AppendChild(row);
			foreach (DataColumn c in dt.Columns)
			{
				object v = dt.Rows[0][c];
				// DBNull values get no Column element, so on import their slot in the value array
				// stays null.
				if (v is DBNull)
					continue;
				XmlElement col = doc.CreateElement("Column");
				col.SetAttribute("Name", c.ColumnName);
				// Byte arrays become Base64, dates the round-trip "o" format and everything else
				// invariant-culture text, so the file does not depend on the machine's culture.
				col.InnerText = v is byte[] ? Convert.ToBase64String((byte[])v)
					: v is DateTime ? ((DateTime)v).ToString("o", CultureInfo.InvariantCulture)
					: Convert.ToString(v, CultureInfo.InvariantCulture);
				if (v is byte[])
					col.SetAttribute("Base64", "true");
				row.AppendChild(col);
			}
			doc.Save(exportFile);
			return true;
		}

		/// <summary>
		/// Imports the object of a replication file into the target repository below the given
		/// parent; an existing object is overwritten only when the file says ForceUpdate.
		/// </summary>
		public bool Import(Guid parentObjectID, string parentObjectType, string importObjectType, string importFile)
		{
			ObjectReplicationInformation info = ObjectReplicationInformation.LoadInfo(importFile);
			// A file without a header, or one holding another object type, is refused.
			if (!info.ContainsInformation || info.ObjectType != importObjectType)
				return false;
			bool exists = m_Target.SelectObject(importObjectType, "ID", info.ObjectID).Rows.Count > 0;
			if (exists && !info.ForceUpdate)
				return false;
			XmlDocument doc = new XmlDocument();
			doc.Load(importFile);
			DataTable schema = m_Target.SelectSchema(importObjectType);
			object[] values = new object[schema.Columns.Count];
			foreach (XmlElement col in doc.DocumentElement.SelectNodes("Row/Column"))
			{
				int i = schema.Columns.IndexOf(col.GetAttribute("Name"));
				if (i < 0)
					continue;
				// Columns are matched to the target schema by name, so file columns absent from
				// the target are dropped; values go in as strings or, when flagged Base64, as byte
				// arrays.
				values[i] = col.GetAttribute("Base64") == "true" ? (object)Convert.FromBase64String(col.InnerText) : col.InnerText;
			}
			// The parent link column is named "ID" plus the parent type, e.g. parent type
			// ReportingBook gives IDReportingBook; it replaces the file's value only when that
			// column exists and the parent ID is not empty.
			int parent = schema.Columns.IndexOf("ID" + parentObjectType);
			if (parent >= 0 && parentObjectID != Guid.Empty)
				values[parent] = parentObjectID;
			m_Target.WriteObject(importObjectType, schema, values, "ID", info.ObjectID);
			return true;
		}
	}
}

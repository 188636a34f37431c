/*
 * Reads and writes this driver's one extra setting, AdminServerLocation, as a child of a TM1
 * element; Deserialize selects and unselects that element around the read, mirroring the Begin/End
 * pair in Serialize, so both sides must use the same names.
 */
using System.Xml.Serialization;

namespace AlnoLix.Tree
{
	using AlnoLix.Tools;
	using AlnoLix.ServerAPI;
	using AlnoLix.ServerAPI.Database;
	using AlnoLix.ServerAPI.Database.Online;
	using Torvodex.Common.Tools.Xml;

	public class ProjectDataSourceDriverTM1SpecificProperties : ProjectDataSourceDriverSpecificPropertiesBase
	{
		public string AdminServerLocation { get; set; }

		protected override bool Deserialize(XmlLoader loader)
		{
			loader.SelectElement("TM1");
			loader.ReadElement<string>("AdminServerLocation", (value) => { AdminServerLocation = value; });
			loader.UnselectElement();
			return true;
		}

		protected override void Serialize(XmlBuilder builder)
		{
			builder.BeginElement("TM1");
			builder.AddElement<string>("AdminServerLocation", AdminServerLocation);
			builder.EndElement();
		}
	}
}

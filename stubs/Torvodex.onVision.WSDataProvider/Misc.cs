// Stand-in for the remaining data objects of Torvodex.onVision.WSDataProvider: business data sources,
// member browser items and levels, and the empty namespaces the web client imports.
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Torvodex.onVision.WSDataProvider
{
	/// <summary>A business database of the report catalog and the logon the user gives for it.</summary>
	public class DataSource
	{
		[XmlAttribute] public string Name { get; set; }
		[XmlAttribute] public string UserName { get; set; }
		[XmlAttribute] public string Password { get; set; }
	}

	/// <summary>The business databases of the report catalog.</summary>
	public class DataSources : XmlObject
	{
		public DataSources() { Items = new List<DataSource>(); }
		[XmlElement("DataSource")] public List<DataSource> Items { get; set; }
	}
}

namespace Torvodex.onVision.WSDataProvider.PropertyBags.ElementBrowser
{
	/// <summary>A member the member browser shows.</summary>
	public class Member : XmlObject
	{
		[XmlAttribute] public string UniqueName { get; set; }
		[XmlAttribute] public string Caption { get; set; }
		[XmlAttribute] public bool HasChildren { get; set; }
		[XmlElement("Member")] public System.Collections.Generic.List<Member> Children { get; set; }
	}

	/// <summary>A level of a member list.</summary>
	public class Level
	{
		[XmlAttribute] public string UniqueName { get; set; }
		[XmlAttribute] public string Caption { get; set; }
	}

	/// <summary>The levels of a member list.</summary>
	public class Levels : XmlObject
	{
		public Levels() { Items = new List<Level>(); }
		[XmlElement("Level")] public List<Level> Items { get; set; }
	}
}

namespace Torvodex.onVision.WSDataProvider.Admin { internal class NamespaceAnchor { } }
namespace Torvodex.onVision.WSDataProvider.ServiceProviders { internal class NamespaceAnchor { } }
namespace Torvodex.onVision.WSDataProvider.TcpClient { internal class NamespaceAnchor { } }

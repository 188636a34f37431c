// Stand-in for the property bags of Torvodex.onVision.WSDataProvider: the render information of an action
// and the result of the member-selection dialog, as the web client writes them to the engine.
using System.Xml.Serialization;

namespace Torvodex.onVision.WSDataProvider.PropertyBags.Actions
{
	public enum RenderRegion { Report, Cell, CellRange }

	/// <summary>Which part of the report an action asks to render again.</summary>
	public class RenderInfo : XmlObject
	{
		public RenderRegion RenderRegion { get; set; }

		public string SerializeToXML()
		{
			return Save();
		}
	}
}

namespace Torvodex.onVision.WSDataProvider.PropertyBags
{
	/// <summary>How the member-selection dialog closed and what it selected.</summary>
	public class SelectMemberResult : XmlObject
	{
		public bool ClosedWithOk { get; set; }
		public string SelectedMember { get; set; }
		public bool ReloadReportAfterCancel { get; set; }
	}
}

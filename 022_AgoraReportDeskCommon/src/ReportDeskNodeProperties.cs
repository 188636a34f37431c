/*
 * Names the node table columns, matching ReportDeskNode's DBCOl_ constants except Password and
 * CRC.
 */
namespace Agora.ReportDesk.Common
{
	public enum ReportDeskNodeProperties
	{
		Category
		,NodeID
		,ParentID
		,NodeType
		,NodeSubType
		,Code
		,Title
		,Comments
		,Link1ID
		,Link2ID
		,Other
		,ModifiedBy
		,Modified
		,Locked
		,Other2
	}
}

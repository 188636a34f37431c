/*
 * Database kinds that steer SQL text generation, such as date literals and column lists; Unknown
 * is zero.
 */
namespace Agora.ReportDesk.Common
{
	public enum ReportDeskDBHints
	{
		Access=1,Oracle=2,SQLServer=3,MYSQL=4, DB2 =5, Unknown=0
	}
}

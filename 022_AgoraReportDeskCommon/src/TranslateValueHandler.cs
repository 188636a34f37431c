/*
 * Delegate that maps one string value to another, given extra string parameters.
 */
namespace Agora.ReportDesk.Common
{
	public delegate string TranslateValueHandler(string value, string[] parameters);
}

/*
 * Contract for a server configuration page: tree title, icon and WinForms panel, with its data
 * loaded from an XML string and read back through ServerConfigSave.
 */
namespace Agora.ReportDesk.Common
{
	public interface ReportDeskServerConfigHandler
	{
		bool ServerConfigEnabled { get; }
		System.Drawing.Icon ServerConfigIcon { get; }
		string ServerConfigTreeTitle { get; }
		string ServerConfigInternalCode { get; }
		System.Windows.Forms.Panel ServerConfigPanel { get; }
		string ServerConfigSave { get; }
		void ServerConfigLoad(string xmlBuffer);
		bool ServerConfigEdittingServer { set; }
		bool ServerConfigEdittingToken { set; }
	}
}

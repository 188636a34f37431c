/*
 * Contract for a settings component: ReportDeskSettingsManager resets it with LoadDefaultSettings,
 * then hands it its RegSettings element to read or write, while the panel methods and
 * SettingsChanged serve an editing UI.
 */
using System.Xml;
using System.Windows.Forms;

namespace Agora.ReportDesk.Common
{
	public interface  ReportDeskSettingsHandler
	{
		event SettingsChangedHandler SettingsChanged;
		bool GetSupportsSettings();
		Panel GetSettingsPanel();
		void LoadStoredSettingsIntoControls();
		void CheckSettingsForApplying();
		void ApplySettingsChanges();
		string GetSettingsTitle();
		string GetSettingsResourceName();
		string GetSettingsName();

		void LoadSettingsFromXML(XmlTextReader reader);
		void SaveSettingsToXML(XmlTextWriter w);
		void LoadDefaultSettings();
	}
}

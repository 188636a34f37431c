// Missing from the tree: AlnoLix.Resource.StringResource, the product's table of user interface
// texts by key (every file that calls it imports AlnoLix.Resource; 079, which holds that
// namespace, lacks it). It holds the texts the controls and the administration snap-in ask for;
// a key without a text comes back as the key. GetStringWithReplace gives the text with its
// "\n" escapes turned into line breaks.
using System.Collections.Generic;

namespace AlnoLix.Resource
{
	public sealed class StringResource
	{
		private static readonly StringResource _singleton = new StringResource();

		private readonly Dictionary<string, string> m_Texts = new Dictionary<string, string>
		{
			{ "Btn_OK", "OK" },
			{ "Btn_Cancel", "Cancel" },
			{ "Btn_Help", "Help" },
			{ "Cap_Yes", "Yes" },
			{ "Cap_No", "No" },
			{ "Cap_NewCommonObjectStoreRegistration", "New Repository Registration" },
			{ "Cap_RegistrationProperties", "Registration Properties" },
			{ "Cap_Permission_Effective", "Effective Permissions" },
			{ "Cap_Permission_Listing", "Permission Listing" },
			{ "Cap_Security_Listing", "Security Listing" },
			{ "Cap_Selectfile", "Select File" },
			{ "Msg_CreationWizard_BadConnectOracleServer", "No connection to the Oracle server {0} could be made." },
			{ "Msg_DatabaseConnectionString_ConnectionSuccessful", "The connection was made." },
			{ "Msg_Error_EndDateBeforeStartDate", "The end date lies before the start date." },
			{ "Msg_FileDoesNotExist", "The file does not exist." }
		};

		public static StringResource Singleton
		{
			get { return _singleton; }
		}

		public string GetString(string key)
		{
			string text;
			return m_Texts.TryGetValue(key, out text) ? text : key;
		}

		public string GetStringWithReplace(string key)
		{
			return GetString(key).Replace("\\n", "\n");
		}
	}
}

namespace Torvodex.Common.Resources
{
	// Imported beside AlnoLix.Resource by the controls; no type of it is used.
}

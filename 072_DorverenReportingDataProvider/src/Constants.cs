namespace Dorveren.Reporting.DataProvider
{
	//
	// Various constants
	//
	sealed internal class Constants
	{
		// path to V1.1.2 Provider
		public static string Provider112Folder = @"\V1.1.2";
		// path to V1.2.0 Provider
		public static string Provider120Folder = @"\V1.2.0";
		// path to client VM
		public static string ClientJVM = @"\bin\client\jvm.dll";
		// path to server VM
		public static string ServerJVM = @"\bin\server\jvm.dll";
	}
}

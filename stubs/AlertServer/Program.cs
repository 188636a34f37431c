// Stand-in for the Alert server: starts AlertServer on an address and port (default 127.0.0.1:6666)
// and runs until Enter is pressed or the process is stopped.
using System;
using System.Threading;

namespace Agora.AlertServer
{
	public static class Program
	{
		public static int Main(string[] args)
		{
			string address = "127.0.0.1";
			int port = Agora.Common.Alert.AlertRequest.DEFAULT_PORT;
			string data = null;
			for (int i = 0; i + 1 < args.Length; i += 2)
			{
				switch (args[i])
				{
					case "--address": address = args[i + 1]; break;
					case "--port": port = int.Parse(args[i + 1]); break;
					case "--data": data = args[i + 1]; break;
					default:
						Console.Error.WriteLine("usage: AlertServer.exe [--address 127.0.0.1] [--port 6666] [--data tasks.xml]");
						return 1;
				}
			}
			AlertServer server = new AlertServer(new TaskStore(data));
			server.Start(address, port);
			Console.WriteLine("Alert server listening on " + address + ":" + server.Port);
			if (Console.IsInputRedirected)
				Thread.Sleep(Timeout.Infinite);
			Console.ReadLine();
			server.Stop();
			return 0;
		}
	}
}

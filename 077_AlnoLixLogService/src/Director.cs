using System;
using System.Collections;
using System.Configuration;
using System.IO;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Xml.Serialization;
using AlnoLix.LogAPI;
using AlnoLix.Tools.Configuration;
using AlnoLix.Tools.Log;

namespace AlnoLix.Log.Service
{
	/// <summary>
	/// The log server: publishes the Remoting sink "AlnoLix.LogService.LogServiceSink" on the
	/// ListeningPort of the machine configuration's LogService section and writes what it receives
	/// to that section's sinks, through its filters.
	/// </summary>
	public class Director
	{
		public const string SinkUri = "AlnoLix.LogService.LogServiceSink";
		private const string ChannelName = "AlnoLix.LogService";

		private TcpChannel m_refChannel;
		private RemoteLogSink m_refSink;
		private LogRouter m_refRouter;

		public void Start()
		{
			AlnoLix.Tools.Configuration.LogService settings = DWCoreConfiguration.Singleton.MachineConfiguration.LogService;
			m_refRouter = LogRouter.Create(settings.Filters, settings.LogServiceSinks);

			IDictionary properties = new Hashtable();
			properties["name"] = ChannelName;
			properties["port"] = settings.ListeningPort;
			string bindTo = ConfigurationManager.AppSettings["BindTo"];
			if (!string.IsNullOrEmpty(bindTo))
			{
				properties["bindTo"] = bindTo;
				properties["machineName"] = bindTo;
			}
			m_refChannel = new TcpChannel(properties, null, null);
			ChannelServices.RegisterChannel(m_refChannel, false);

			m_refSink = new RemoteLogSink(m_refRouter);
			RemotingServices.Marshal(m_refSink, SinkUri, typeof(ILogSink));
			LOG.WriteInfo(100, "log service started on port {0}", settings.ListeningPort.ToString());
		}

		public void Stop()
		{
			if (m_refSink != null)
			{
				RemotingServices.Disconnect(m_refSink);
				m_refSink = null;
			}
			if (m_refChannel != null)
			{
				m_refChannel.StopListening(null);
				ChannelServices.UnregisterChannel(m_refChannel);
				m_refChannel = null;
			}
			if (m_refRouter != null)
			{
				m_refRouter.Flush();
			}
			LOG.Flush();
		}

		/// <summary>
		/// The object clients reach over Remoting. Entries come one by one or as a batch of
		/// XML-serialized LogObjects; each is routed as soon as it arrives, and text files are
		/// flushed so the service's log is current.
		/// </summary>
		private class RemoteLogSink : MarshalByRefObject, ILogSink
		{
			private readonly LogRouter m_refRouter;

			public RemoteLogSink(LogRouter router)
			{
				m_refRouter = router;
			}

			public override object InitializeLifetimeService()
			{
				return null;
			}

			public void Write(ILogObject logObject)
			{
				if (logObject == null) return;
				m_refRouter.Route(logObject);
				m_refRouter.Flush();
			}

			public void Write(ILogObject[] arrlogObject)
			{
				if (arrlogObject == null) return;
				foreach (ILogObject logObject in arrlogObject)
					m_refRouter.Route(logObject);
				m_refRouter.Flush();
			}

			public void Write(byte[] arrlogObjectStream)
			{
				if (arrlogObjectStream == null) return;
				var serializer = new XmlSerializer(typeof(LogObject[]));
				using (var stream = new MemoryStream(arrlogObjectStream))
				{
					Write((LogObject[])serializer.Deserialize(stream));
				}
			}

			public LogType LogType
			{
				get { return LogType.Hosting; }
			}
		}
	}
}

/*
 * Forwards log entries to a remote sink reached through .NET Remoting over TCP. The constructor
 * stores the server settings and calls Initialize, which builds the object URL, registers a
 * TcpChannel unless one is already registered, and obtains a proxy that stays null on socket
 * errors. Single entries go to the proxy as they are, arrays go as one XML-serialized LogObject[]
 * byte buffer, and exceptions from either Write are caught and dropped.
 */
using System;
using System.Net.Sockets;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using AlnoLix.LogAPI;
using AlnoLix.Tools.Configuration;
using System.IO;
using System.Xml.Serialization;

namespace AlnoLix.Tools.Log
{
    internal class LogServiceSink : ILogSink
    {
        protected const string Const_RemotingURL = "tcp://{0}:{1}/AlnoLix.LogService.LogServiceSink";

        public LogServiceSink(LogServerSink logServiceSink)
        {
            m_refLogServerSinkConfig = logServiceSink;
            Initialize();
        }

        protected void Initialize()
        {
            try
            {
                // Needs a non-empty computer name and a port above 1; otherwise no proxy is made
                // and both Write methods do nothing.
                if (m_refLogServerSinkConfig.ComputerName.Length > 0
                    && m_refLogServerSinkConfig.TcpPort > 1)
                {
                    string strRemotingString = string.Format(Const_RemotingURL, m_refLogServerSinkConfig.ComputerName, m_refLogServerSinkConfig.TcpPort.ToString());

                    bool blnChannelExist = false;
                    // An already registered TcpChannel is reused, since registering a second one
                    // under the default tcp channel name fails.
                    foreach (IChannel refChannel in ChannelServices.RegisteredChannels)
                    {
                        if (refChannel is TcpChannel)
                        {
                            blnChannelExist = true;
                            break;
                        }
                    }

                    TcpChannel refNewChannel = null;
                    if (!blnChannelExist)
                    {
                        refNewChannel = new TcpChannel();
                        ChannelServices.RegisterChannel(refNewChannel, false);
                    }

                    // GetObject only builds a proxy; reading LogType next makes the first remote
                    // call, so an unreachable server shows up here as a SocketException and the
                    // proxy is reset to null.
                    m_refLogSink = (ILogSink)Activator.GetObject(typeof(ILogSink), strRemotingString);
                    LogType logType = m_refLogSink.LogType;
                }
            }
            catch (SocketException refException1)
            {
                m_refLogSink = null;
            }
            catch (Exception refException2)
            {
            }
        }

        #region ILogSink Members

        public void Write(ILogObject logObject)
        {
            if (logObject != null)
            {
                try
                {
                    if (m_refLogSink != null)
                    {
                        m_refLogSink.Write(logObject);
                    }
                }
                catch (Exception refException)
                {
                }
            }
        }

        public void Write(ILogObject[] arrlogObject)
        {
            if (arrlogObject != null)
            {
                try
                {
                    if (m_refLogSink != null)
                    {
                        // XmlSerializer is built for LogObject[], so each element is cast to
                        // LogObject; any other ILogObject type throws here and the catch drops the
                        // whole batch.
                        LogObject[] arr = new LogObject[arrlogObject.Length];
                        for (int i = 0; i < arrlogObject.Length; i++)
                        {
                            arr[i] = (LogObject)arrlogObject[i];
                        }

                        XmlSerializer objSerializer = new XmlSerializer(typeof(LogObject[]));
                        // Serialize the log objects to the memory stream
                        MemoryStream stream = new MemoryStream();
                        objSerializer.Serialize(stream, arr);

                        byte[] buffer = stream.ToArray();
                        stream.Close();

                        m_refLogSink.Write(buffer);
                    }
                }
                catch (Exception refException)
                {
                }
            }
        }

        public void Write(byte[] arrlogObjectStream)
        {
        }

        public global::AlnoLix.LogAPI.LogType LogType
        {
            get { return global::AlnoLix.LogAPI.LogType.Hosting; }
        }

        #endregion

        #region Member variables

        protected LogServerSink m_refLogServerSinkConfig;
        protected ILogSink m_refLogSink;

        #endregion
    }
}

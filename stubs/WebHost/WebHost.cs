// Stand-in for Mono's xsp4 web server, whose Debian build (4.2) stops at start-up on Mono 6.8. It
// takes xsp4's options (--address, --port, --root), hosts the folder as an ASP.NET application
// through System.Web's own hosting (ApplicationHost, HttpRuntime) and answers over HttpListener.
// It runs until it is stopped.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.ServiceModel.Configuration;
using System.Threading;
using System.Web;
using System.Web.Configuration;
using System.Web.Hosting;

namespace WebHost
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            string address = "0.0.0.0", root = ".";
            int port = 9000;
            // Only address, port and root are read, each followed by its value and with any
            // leading dashes dropped. Any other option, such as xsp4's --applications or
            // --nonstop, ends start-up with exit code 1, and a last option that has no value is
            // ignored.
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                switch (args[i].TrimStart('-'))
                {
                    case "address": address = args[i + 1]; break;
                    case "port": port = int.Parse(args[i + 1]); break;
                    case "root": root = args[i + 1]; break;
                    default: Console.Error.WriteLine("Unknown option " + args[i]); return 1;
                }
            }
            root = Path.GetFullPath(root);
            // The application's domain loads the host class from the application's bin folder.
            string bin = Path.Combine(root, "bin");
            Directory.CreateDirectory(bin);
            string self = typeof(Program).Assembly.Location;
            string copy = Path.Combine(bin, Path.GetFileName(self));
            if (!File.Exists(copy) || File.GetLastWriteTimeUtc(copy) < File.GetLastWriteTimeUtc(self)) File.Copy(self, copy, true);

            RequestHost host = (RequestHost)ApplicationHost.CreateApplicationHost(typeof(RequestHost), "/", root);
            HttpListener listener = new HttpListener();
            listener.Prefixes.Add("http://" + address + ":" + port + "/");
            listener.Start();
            Console.WriteLine("Listening on address: " + address);
            Console.WriteLine("Root directory: " + root);
            Console.WriteLine("Listening on port: " + port);
            // Nothing on the console ends this loop. xsp4 stops when Return is pressed unless
            // --nonstop is given, but this host runs until its process is ended.
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                ThreadPool.QueueUserWorkItem(_ => Serve(host, context));
            }
        }

        private static void Serve(RequestHost host, HttpListenerContext context)
        {
            try
            {
                HttpListenerRequest req = context.Request;
                RequestData data = new RequestData
                {
                    Verb = req.HttpMethod,
                    Path = req.Url.AbsolutePath,
                    Query = req.Url.Query.TrimStart('?'),
                    Version = "HTTP/" + req.ProtocolVersion,
                    RemoteAddress = req.RemoteEndPoint.Address.ToString(),
                    RemotePort = req.RemoteEndPoint.Port,
                    LocalAddress = req.LocalEndPoint.Address.ToString(),
                    LocalPort = req.LocalEndPoint.Port,
                };
                foreach (string name in req.Headers.AllKeys) data.Headers.Add(new[] { name, req.Headers[name] });
                using (MemoryStream body = new MemoryStream())
                {
                    req.InputStream.CopyTo(body);
                    data.Body = body.ToArray();
                }
                ResponseData result = host.Process(data);
                HttpListenerResponse res = context.Response;
                res.StatusCode = result.Status;
                res.StatusDescription = result.StatusText ?? string.Empty;
                foreach (string[] header in result.Headers)
                {
                    // The application's own Content-Length is dropped, and the length of the
                    // buffered body is set in its place below.
                    if (string.Equals(header[0], "Content-Length", StringComparison.OrdinalIgnoreCase)) continue;
                    if (string.Equals(header[0], "Content-Type", StringComparison.OrdinalIgnoreCase)) res.ContentType = header[1];
                    else res.AddHeader(header[0], header[1]);
                }
                res.ContentLength64 = result.Body.Length;
                res.OutputStream.Write(result.Body, 0, result.Body.Length);
                res.Close();
            }
            catch (Exception e)
            {
                Console.Error.WriteLine(e);
                try { context.Response.StatusCode = 500; context.Response.Close(); } catch (Exception) { }
            }
        }
    }

    [Serializable]
    public class RequestData
    {
        public string Verb, Path, Query, Version, RemoteAddress, LocalAddress;
        public int RemotePort, LocalPort;
        public List<string[]> Headers = new List<string[]>();
        public byte[] Body;
    }

    [Serializable]
    public class ResponseData
    {
        public int Status = 200;
        public string StatusText = "OK";
        public List<string[]> Headers = new List<string[]>();
        public byte[] Body = new byte[0];
    }

    /// <summary>Lives in the application's domain and runs each request through HttpRuntime.</summary>
    public class RequestHost : MarshalByRefObject
    {
        public RequestHost()
        {
            // IIS gives a site that enables ASP.NET compatibility for WCF the session and context in its services.
            ServiceHostingEnvironmentSection wcf = WebConfigurationManager.GetSection("system.serviceModel/serviceHostingEnvironment") as ServiceHostingEnvironmentSection;
            if (wcf != null && wcf.AspNetCompatibilityEnabled) HttpApplication.RegisterModule(typeof(AspNetCompatibilityModule));
        }

        public override object InitializeLifetimeService() { return null; }

        public ResponseData Process(RequestData data)
        {
            WorkerRequest wr = new WorkerRequest(data);
            try
            {
                HttpRuntime.ProcessRequest(wr);
                wr.Done.WaitOne();
            }
            catch (ThreadAbortException)
            {
                // Response.End ends the request by aborting the thread that runs it.
                Thread.ResetAbort();
                wr.Done.WaitOne(TimeSpan.FromSeconds(30));
            }
            return wr.Response;
        }
    }

    internal class WorkerRequest : SimpleWorkerRequest
    {
        private readonly RequestData _data;
        private readonly MemoryStream _body = new MemoryStream();
        internal readonly ResponseData Response = new ResponseData();
        internal readonly ManualResetEvent Done = new ManualResetEvent(false);

        internal WorkerRequest(RequestData data)
            : base(data.Path.TrimStart('/'), data.Query, TextWriter.Null)
        {
            _data = data;
        }

        public override string GetUriPath() { return _data.Path; }
        public override string GetFilePath() { return _data.Path; }
        public override string GetPathInfo() { return string.Empty; }
        public override string GetFilePathTranslated() { return MapPath(_data.Path); }
        public override string GetHttpVerbName() { return _data.Verb; }
        public override string GetHttpVersion() { return _data.Version; }
        public override string GetRawUrl() { return _data.Query.Length == 0 ? _data.Path : _data.Path + "?" + _data.Query; }
        public override string GetRemoteAddress() { return _data.RemoteAddress; }
        public override int GetRemotePort() { return _data.RemotePort; }
        public override string GetLocalAddress() { return _data.LocalAddress; }
        public override int GetLocalPort() { return _data.LocalPort; }

        public override string GetKnownRequestHeader(int index)
        {
            return GetUnknownRequestHeader(GetKnownRequestHeaderName(index));
        }

        public override string GetUnknownRequestHeader(string name)
        {
            foreach (string[] h in _data.Headers)
                if (string.Equals(h[0], name, StringComparison.OrdinalIgnoreCase)) return h[1];
            return null;
        }

        public override string[][] GetUnknownRequestHeaders()
        {
            List<string[]> unknown = new List<string[]>();
            foreach (string[] h in _data.Headers)
                if (GetKnownRequestHeaderIndex(h[0]) < 0) unknown.Add(h);
            return unknown.ToArray();
        }

        public override byte[] GetPreloadedEntityBody() { return _data.Body; }
        public override bool IsEntireEntityBodyIsPreloaded() { return true; }
        public override int GetTotalEntityBodyLength() { return _data.Body.Length; }
        public override int GetPreloadedEntityBodyLength() { return _data.Body.Length; }
        public override int ReadEntityBody(byte[] buffer, int size) { return 0; }

        public override void SendStatus(int statusCode, string statusDescription)
        {
            Response.Status = statusCode;
            Response.StatusText = statusDescription;
        }

        public override void SendKnownResponseHeader(int index, string value)
        {
            Response.Headers.Add(new[] { GetKnownResponseHeaderName(index), value });
        }

        public override void SendUnknownResponseHeader(string name, string value)
        {
            Response.Headers.Add(new[] { name, value });
        }

        public override void SendResponseFromMemory(byte[] data, int length) { _body.Write(data, 0, length); }

        public override void SendResponseFromFile(string filename, long offset, long length)
        {
            using (FileStream f = File.OpenRead(filename))
            {
                f.Seek(offset, SeekOrigin.Begin);
                byte[] buffer = new byte[length];
                int read = f.Read(buffer, 0, buffer.Length);
                _body.Write(buffer, 0, read);
            }
        }

        /// <summary>
        /// Flushing sends nothing here. The body stays in memory until EndOfRequest, and Serve
        /// writes it out only after Process returns, so no output reaches the client while the page
        /// runs, unlike the flush that HttpWorkerRequest defines.
        /// </summary>
        public override void FlushResponse(bool finalFlush) { }

        public override void EndOfRequest()
        {
            Response.Body = _body.ToArray();
            Done.Set();
        }
    }
}

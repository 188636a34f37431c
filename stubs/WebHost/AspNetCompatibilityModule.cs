// Stand-in for the ASP.NET compatibility mode of WCF that IIS gives a site (Mono's System.ServiceModel reads
// neither aspNetCompatibilityEnabled nor AspNetCompatibilityRequirements). The web host registers this module
// where the site's web.config enables it: a .svc request then carries the ASP.NET session, and each service
// operation runs with HttpContext.Current set to the request's context.
using System;
using System.Collections.Generic;
using System.Reflection;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Dispatcher;
using System.Web;
using System.Web.SessionState;

namespace WebHost
{
    public class AspNetCompatibilityModule : IHttpModule
    {
        private static readonly HashSet<ServiceHostBase> s_Prepared = new HashSet<ServiceHostBase>();

        public void Init(HttpApplication application)
        {
            application.PostMapRequestHandler += (sender, e) =>
            {
                HttpContext context = ((HttpApplication)sender).Context;
                if (context.Handler != null && !(context.Handler is IRequiresSessionState)
                    && context.Handler.GetType().FullName == "System.ServiceModel.Channels.SvcHttpHandler")
                    context.Handler = new ServiceHandler(context.Handler);
            };
        }

        public void Dispose()
        {
        }

        /// <summary>The .svc handler with the session; it gives the service's operations the request's context.</summary>
        private sealed class ServiceHandler : IHttpHandler, IRequiresSessionState
        {
            private readonly IHttpHandler _inner;

            internal ServiceHandler(IHttpHandler inner)
            {
                _inner = inner;
            }

            public bool IsReusable { get { return false; } }

            public void ProcessRequest(HttpContext context)
            {
                Type type = _inner.GetType();
                PropertyInfo hostProperty = type.GetProperty("Host");
                if (hostProperty.GetValue(_inner, null) == null)
                    type.GetMethod("EnsureServiceHost", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(_inner, null);
                Prepare((ServiceHostBase)hostProperty.GetValue(_inner, null));
                _inner.ProcessRequest(context);
            }

            private static void Prepare(ServiceHostBase host)
            {
                lock (s_Prepared)
                {
                    if (!s_Prepared.Add(host)) return;
                    foreach (ChannelDispatcherBase channelDispatcher in host.ChannelDispatchers)
                    {
                        ChannelDispatcher dispatcher = channelDispatcher as ChannelDispatcher;
                        if (dispatcher == null) continue;
                        foreach (EndpointDispatcher endpoint in dispatcher.Endpoints)
                        {
                            foreach (DispatchOperation operation in endpoint.DispatchRuntime.Operations)
                                operation.CallContextInitializers.Add(new RequestContextInitializer());
                            endpoint.DispatchRuntime.UnhandledDispatchOperation.CallContextInitializers.Add(new RequestContextInitializer());
                        }
                    }
                }
            }
        }

        /// <summary>Sets HttpContext.Current to the context of the request that the operation answers.</summary>
        private sealed class RequestContextInitializer : ICallContextInitializer
        {
            public object BeforeInvoke(InstanceContext instanceContext, IClientChannel channel, Message message)
            {
                HttpContext previous = HttpContext.Current;
                HttpContext.Current = RequestHttpContext();
                return previous;
            }

            public void AfterInvoke(object correlationState)
            {
                HttpContext.Current = (HttpContext)correlationState;
            }

            private static HttpContext RequestHttpContext()
            {
                // Mono's HTTP request context holds its AspNetHttpContextInfo as Context; its Source is the HttpContext.
                OperationContext operation = OperationContext.Current;
                object request = operation == null ? null : operation.RequestContext;
                PropertyInfo contextProperty = request == null ? null : request.GetType().GetProperty("Context");
                object info = contextProperty == null ? null : contextProperty.GetValue(request, null);
                PropertyInfo sourceProperty = info == null ? null : info.GetType().GetProperty("Source");
                return sourceProperty == null ? null : sourceProperty.GetValue(info, null) as HttpContext;
            }
        }
    }
}

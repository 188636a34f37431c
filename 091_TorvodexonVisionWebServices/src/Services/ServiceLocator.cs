/*
 * Lazily builds one process-wide ServiceContainer holding the web service's implementations and
 * hands out typed lookups through GetService<T>. The first call to Instance registers every
 * service under its interface type, and later calls return the same container.
 */
using System;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Services;
using Torvodex.onVision.WebServices.Services.Credentials;
using System.ComponentModel.Design;

namespace Torvodex.onVision.WebServices.Services
{
    internal class ServiceLocator : ServiceContainer
    {
        private static readonly object padlock = new object();
        private static volatile ServiceLocator _locator;

        public ServiceLocator()
            : base()
        {
        }

        public static ServiceLocator Instance
        {
            get
            {
                // Double-checked locking: the volatile field and the second null check inside the
                // lock ensure that only one thread builds the container.
                if (_locator == null)
                {
                    lock (padlock)
                    {
                        if (_locator == null)
                        {
                            var locator = new ServiceLocator();
                            locator.AddService(typeof(IHttpSession), new HttpSession());
                            locator.AddService(typeof(IHttpContextHelper), new HttpContextHelper());
                            // UrlBuilder receives the already registered IHttpContextHelper, so
                            // this line must stay after the HttpContextHelper registration.
                            locator.AddService(typeof(IUrlBuilder), new UrlBuilder(locator.GetService<IHttpContextHelper>()));
                            locator.AddService(typeof(ICosContextHandler), new CosContextHandler());
                            locator.AddService(typeof(ILoginFromService) , new LoginFromService());
                            locator.AddService(typeof(ILogoutFromService) , new LogoutFromService());
                            locator.AddService(typeof(IRequestHelper), new RequestHelper());
                            locator.AddService(typeof(ISimpleCosObjectBuilder), new SimpleCosObjectBuilder());
                            locator.AddService(typeof(ILanguageHandler), new LanguageHandler());
                            locator.AddService(typeof(IReportMetaDataConverter), new ReportMetaDataConverter());
                            locator.AddService(typeof(IFSProvider), new IFSProvider());
                            locator.AddService(typeof(ICredentialsFactory), new CredentialsFactory());
                            locator.AddService(typeof(IEnvironment), new Environment());
                            // The field is assigned only after all registrations, so a thread that
                            // skips the lock never sees a partly filled container.
                            _locator = locator;

                        }
                    }
                }
                return _locator;
            }
        }

        public override object GetService(Type serviceType)
        {
            return base.GetService(serviceType);
        }

        public T GetService<T>()
        {
            // ServiceContainer returns null for an unregistered type; the cast then gives null for
            // a reference type and throws for a value type.
            return (T)GetService(typeof(T));
        }
    }
}

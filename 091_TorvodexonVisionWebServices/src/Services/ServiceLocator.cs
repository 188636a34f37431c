using System;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Services;
using Torvodex.onVision.WebServices.Services.Credentials;
using System.ComponentModel.Design;

namespace Torvodex.onVision.WebServices.Services
{
    internal class ServiceLocator : ServiceContainer
    {
        private static readonly object padlock = new object();
        private static ServiceLocator _locator;

        public ServiceLocator()
            : base()
        {
        }

        public static ServiceLocator Instance
        {
            get
            {
                if (_locator == null)
                {
                    lock (padlock)
                    {
                        if (_locator == null)
                        {
                            _locator = new ServiceLocator();
                            _locator.AddService(typeof(IHttpSession), new HttpSession());
                            _locator.AddService(typeof(IHttpContextHelper), new HttpContextHelper());
                            _locator.AddService(typeof(IUrlBuilder), new UrlBuilder(_locator.GetService<IHttpContextHelper>()));                    
                            _locator.AddService(typeof(ICosContextHandler), new CosContextHandler());
                            _locator.AddService(typeof(ILoginFromService) , new LoginFromService());
                            _locator.AddService(typeof(ILogoutFromService) , new LogoutFromService());
                            _locator.AddService(typeof(IRequestHelper), new RequestHelper());
                            _locator.AddService(typeof(ISimpleCosObjectBuilder), new SimpleCosObjectBuilder());
                            _locator.AddService(typeof(ILanguageHandler), new LanguageHandler());
                            _locator.AddService(typeof(IReportMetaDataConverter), new ReportMetaDataConverter());
                            _locator.AddService(typeof(IFSProvider), new IFSProvider());
                            _locator.AddService(typeof(ICredentialsFactory), new CredentialsFactory());
                            _locator.AddService(typeof(IEnvironment), new Environment());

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
            return (T)GetService(typeof(T));
        }
    }
}

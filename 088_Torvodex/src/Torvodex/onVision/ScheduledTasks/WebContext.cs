using System.ComponentModel.DataAnnotations;
using System.ServiceModel.DomainServices.Client;
using System.ServiceModel.DomainServices.Client.ApplicationServices;
using System.Windows;
using System.Windows.Browser;
using System.Windows.Controls;

namespace Torvodex.onVision.ScheduledTasks
{
    // Service context class for custom methods and properties.
    public sealed class WebContext : WebContextBase
    {
        /// <summary>
        /// Takes no arguments, so the context can be created without any setup.
        /// </summary>
        public WebContext()
        {
        }

        // Current instance of the WebContext.
        public static new WebContext Current
        {
            // Casts the base Current instance, so it holds only when the running instance is this
            // WebContext type.
            get
            {
                return (WebContext)WebContextBase.Current;
            }
        }
    }
}

// Stand-in for the VSTO add-in base class (Microsoft.Office.Tools.AddInBase). The Office host (here the
// host program that plays Excel's part) creates the add-in with its host services, calls Initialize,
// asks it for its ribbon through RequestService, then raises Startup.
using System;
using Microsoft.Office.Core;

namespace Microsoft.Office.Tools
{
    public class AddInBase
    {
        private readonly IServiceProvider hostContext;

        public AddInBase(IServiceProvider hostContext)
        {
            this.hostContext = hostContext;
        }

        public event EventHandler Startup;

        /// <summary>The host object (such as the Application) that the host serves for this type.</summary>
        protected object GetHostItem(Type type, string cookie)
        {
            object item = hostContext == null ? null : hostContext.GetService(type);
            if (item == null)
                throw new ArgumentException("The host has no item " + cookie + " of type " + type.FullName + ".");
            return item;
        }

        public virtual void Initialize()
        {
        }

        /// <summary>The add-in's ribbon markup and callbacks; none unless the add-in overrides this.</summary>
        protected virtual IRibbonExtensibility CreateRibbonExtensibilityObject()
        {
            return null;
        }

        /// <summary>What the host asks for by interface id; the ribbon for IRibbonExtensibility.</summary>
        public object RequestService(Guid serviceGuid)
        {
            if (serviceGuid == typeof(IRibbonExtensibility).GUID)
                return CreateRibbonExtensibilityObject();
            return null;
        }

        public void OnStartup()
        {
            EventHandler handler = Startup;
            if (handler != null) handler(this, EventArgs.Empty);
        }
    }
}

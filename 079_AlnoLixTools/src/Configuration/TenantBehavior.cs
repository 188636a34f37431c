/*
 * Endpoint behavior that, on a WCF client endpoint, registers a TenantInspector as a client
 * message inspector; the binding-parameter, dispatch and validation hooks do nothing.
 */
using System.ServiceModel.Description;
using System.ServiceModel.Channels;
using System.ServiceModel.Dispatcher;

namespace AlnoLix.Tools.Configuration
{
    public class TenantBehavior : IEndpointBehavior
    {
        public void AddBindingParameters(ServiceEndpoint endpoint, BindingParameterCollection bindingParameters)
        {
            
        }

        public void ApplyClientBehavior(ServiceEndpoint endpoint, ClientRuntime clientRuntime)
        {
            // A new inspector instance is created for each client runtime this behavior is applied
            // to.
            clientRuntime.MessageInspectors.Add(new TenantInspector());
        }

        public void ApplyDispatchBehavior(ServiceEndpoint endpoint, EndpointDispatcher endpointDispatcher)
        {
         
        }

        public void Validate(ServiceEndpoint endpoint)
        {
            
        }
    }
}

/*
 * Attaches a message inspector to a WCF endpoint that changes the HTTP status of fault replies to
 * 200 OK. As a BehaviorExtensionElement it can be registered in configuration, where
 * CreateBehavior supplies the behavior instance. As an IEndpointBehavior it adds the inspector in
 * ApplyDispatchBehavior and leaves the other hooks empty.
 */
using System;
using System.Net;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Configuration;
using System.ServiceModel.Description;
using System.ServiceModel.Dispatcher;

namespace Torvodex.onVision.WebServices.Services.Faults
{
    /// <summary>
    /// Endpoint behavior that returns faults with HTTP status 200,
    /// so that browser based clients can read the fault message.
    /// </summary>
    public class SilverlightFaultBehavior : BehaviorExtensionElement, IEndpointBehavior
    {
        public void ApplyDispatchBehavior(ServiceEndpoint endpoint, EndpointDispatcher endpointDispatcher)
        {
            SilverlightFaultMessageInspector inspector = new SilverlightFaultMessageInspector();
            // Applies on the service side only; ApplyClientBehavior is empty, so client endpoints
            // get no inspector.
            endpointDispatcher.DispatchRuntime.MessageInspectors.Add(inspector);
        }

        public void AddBindingParameters(ServiceEndpoint endpoint, BindingParameterCollection bindingParameters)
        {
        }

        public void ApplyClientBehavior(ServiceEndpoint endpoint, ClientRuntime clientRuntime)
        {
        }

        public void Validate(ServiceEndpoint endpoint)
        {
        }

        public override Type BehaviorType
        {
            get { return typeof(SilverlightFaultBehavior); }
        }

        protected override object CreateBehavior()
        {
            return new SilverlightFaultBehavior();
        }

        public class SilverlightFaultMessageInspector : IDispatchMessageInspector
        {
            public void BeforeSendReply(ref Message reply, object correlationState)
            {
                // Non-fault replies keep whatever status they already have.
                if (reply.IsFault)
                {
                    HttpResponseMessageProperty property = new HttpResponseMessageProperty();
                    property.StatusCode = HttpStatusCode.OK;
                    // Stored under HttpResponseMessageProperty.Name, the key from which the HTTP
                    // transport takes the status code.
                    reply.Properties[HttpResponseMessageProperty.Name] = property;
                }
            }

            public object AfterReceiveRequest(ref Message request, IClientChannel channel, InstanceContext instanceContext)
            {
                // No correlation state is needed, so BeforeSendReply receives null.
                return null;
            }
        }
    }
}

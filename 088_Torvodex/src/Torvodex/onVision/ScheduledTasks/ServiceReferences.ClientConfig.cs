/*
 * Supplies the binding and endpoint address for the scheduled tasks service client in code rather
 * than reading them from a configuration file.
 */
namespace Torvodex.onVision.ScheduledTasks {
    /// <summary>
    /// Returns client configuration object.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Silverlight.ServiceReference.ClientConfigCodeGenerator", "3.0.0.0")]
    public class ServiceReferenceClientConfiguration {
        
        /// <summary>
        /// Configuration of the "ScheduledTasksService.ScheduledTasksService.IScheduledTasksService" endpoint.
        /// </summary>
        public static System.ServiceModel.Channels.Binding GetBindingForEndpoint_ScheduledTasksService_ScheduledTasksService_IScheduledTasksService() {
            System.ServiceModel.BasicHttpBinding result = new System.ServiceModel.BasicHttpBinding();
            // Both limits are 64 KiB, and WCF rejects any reply larger than
            // MaxReceivedMessageSize. Keep the two values equal when raising them for larger task
            // lists.
            result.MaxBufferSize = 65536;
            result.MaxReceivedMessageSize = 65536;
            return result;
        }
        
        /// <summary>
        /// Configuration of the "ScheduledTasksService.ScheduledTasksService.IScheduledTasksService" endpoint.
        /// </summary>
        public static System.ServiceModel.EndpointAddress GetEndpointAddressForEndpoint_ScheduledTasksService_ScheduledTasksService_IScheduledTasksService() {
            // The address is fixed at build time, so any other deployment needs it changed here or
            // replaced by the caller.
            return new System.ServiceModel.EndpointAddress("http://localhost:8000/ScheduledTasksService/ScheduledTasksService/ScheduledTasksServic" +
                    "e.svc");
        }
    }
}

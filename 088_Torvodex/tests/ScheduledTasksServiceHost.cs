using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using Torvodex.onVision.ScheduledTasks;
using Torvodex.onVision.ScheduledTasks.ScheduledTasksService;

namespace Torvodex.onVision.ScheduledTasks.Tests
{
    /// <summary>
    /// The server side of the ScheduledTasksService contract (as 091 declares it), for the client's
    /// calls, with the operations these tests use.
    /// </summary>
    [ServiceContract(Name = "ScheduledTasksService", Namespace = "http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks")]
    public interface IScheduledTasksServer
    {
        [OperationContract]
        [FaultContract(typeof(UserIsNotLoggedInFault), Name = "UserIsNotLoggedInFault", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [FaultContract(typeof(CommandExecutionFault), Name = "CommandExecutionFault", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [FaultContract(typeof(UnhandledServiceFault), Name = "UnhandledServiceFault", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        List<ScheduledTask> GetScheduledTasks();

        [OperationContract]
        [FaultContract(typeof(UserIsNotLoggedInFault), Name = "UserIsNotLoggedInFault", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [FaultContract(typeof(CommandExecutionFault), Name = "CommandExecutionFault", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [FaultContract(typeof(UnhandledServiceFault), Name = "UnhandledServiceFault", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        ScheduledTaskDefinition GetScheduledTaskDefinition(string taskId);
    }

    /// <summary>
    /// Holds the tasks of a logged-in user; a user who is not logged in gets UserIsNotLoggedInFault
    /// as 091's CheckSessionState gives it.
    /// </summary>
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single)]
    public class ScheduledTasksServer : IScheduledTasksServer
    {
        public bool IsUserLoggedIn = true;

        public readonly List<ScheduledTask> Tasks = new List<ScheduledTask>();

        public readonly Dictionary<string, ScheduledTaskDefinition> Definitions = new Dictionary<string, ScheduledTaskDefinition>();

        public List<ScheduledTask> GetScheduledTasks()
        {
            if (!IsUserLoggedIn)
            {
                throw new FaultException<UserIsNotLoggedInFault>(new UserIsNotLoggedInFault { Message = "The user is not logged in." });
            }
            return Tasks;
        }

        public ScheduledTaskDefinition GetScheduledTaskDefinition(string taskId)
        {
            ScheduledTaskDefinition task;
            if (!Definitions.TryGetValue(taskId, out task))
            {
                throw new FaultException<CommandExecutionFault>(new CommandExecutionFault { Message = "Unknown task " + taskId });
            }
            return task;
        }
    }

    /// <summary>
    /// Hosts a ScheduledTasksServer on 127.0.0.1 on a free port.
    /// </summary>
    public sealed class ScheduledTasksServiceHost : IDisposable
    {
        private readonly ServiceHost _host;

        public ScheduledTasksServiceHost(ScheduledTasksServer server)
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();

            Address = new EndpointAddress("http://127.0.0.1:" + port + "/ScheduledTasksService.svc");
            _host = new ServiceHost(server);
            _host.AddServiceEndpoint(typeof(IScheduledTasksServer), new BasicHttpBinding(), Address.Uri);
            _host.Open();
        }

        public EndpointAddress Address { get; private set; }

        /// <summary>
        /// A client with the binding the application configures, pointed at this host.
        /// </summary>
        public ScheduledTasksServiceClient CreateClient()
        {
            return new ScheduledTasksServiceClient(
                ServiceReferenceClientConfiguration.GetBindingForEndpoint_ScheduledTasksService_ScheduledTasksService_IScheduledTasksService(),
                Address);
        }

        public void Dispose()
        {
            _host.Close();
        }
    }
}

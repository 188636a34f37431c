// Client side of the faults declared by the service's operations (FaultContract), as the
// service-reference generator gives them.
namespace Torvodex.onVision.ScheduledTasks.ScheduledTasksService {
    using System.Runtime.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [DataContract(Name = "ScheduledTasksServiceFault", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
    [KnownType(typeof(UserIsNotLoggedInFault))]
    [KnownType(typeof(UnhandledServiceFault))]
    [KnownType(typeof(CommandExecutionFault))]
    public class ScheduledTasksServiceFault {

        private string MessageField;

        [DataMember]
        public string Message {
            get { return this.MessageField; }
            set { this.MessageField = value; }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [DataContract(Name = "UserIsNotLoggedInFault", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
    public class UserIsNotLoggedInFault : ScheduledTasksServiceFault {
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [DataContract(Name = "UnhandledServiceFault", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
    public class UnhandledServiceFault : ScheduledTasksServiceFault {
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [DataContract(Name = "CommandExecutionFault", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
    public class CommandExecutionFault : ScheduledTasksServiceFault {
    }
}

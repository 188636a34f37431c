// Client side of the service's lazily loaded report tree node (LodReportTree.Node), as returned by
// GetReportTree / ExpandReportTree; only the members the editor reads.
namespace Torvodex.onVision.ScheduledTasks {
    using System.Runtime.Serialization;

    /// <summary>
    /// The contract name and namespace, not the class name, must match the service's data contract
    /// for the node to deserialize.
    /// </summary>
    [DataContract(Name = "LodReportTree.Node", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Application.Classes")]
    public class LodReportTreeNode : System.ComponentModel.INotifyPropertyChanged {

        private string IDField;

        private string TextField;

        [DataMember]
        public string ID {
            get { return this.IDField; }
            set {
                // Compared by reference: an equal but distinct string instance still raises
                // PropertyChanged, while assigning the same instance, or null over null, raises
                // nothing.
                if ((object.ReferenceEquals(this.IDField, value) != true)) {
                    this.IDField = value;
                    this.RaisePropertyChanged("ID");
                }
            }
        }

        [DataMember]
        public string Text {
            get { return this.TextField; }
            set {
                if ((object.ReferenceEquals(this.TextField, value) != true)) {
                    this.TextField = value;
                    this.RaisePropertyChanged("Text");
                }
            }
        }

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        protected void RaisePropertyChanged(string propertyName) {
            // Copied to a local, so a handler removed between the null check and the call cannot
            // cause a null invocation.
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}

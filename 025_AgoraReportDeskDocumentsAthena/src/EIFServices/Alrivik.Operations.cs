/*
 * Supplies the Alrivik SOAP client with a blocking HelloWorld call and the user-state overload of
 * the asynchronous ServerRegisterValueGet call. It also adds that call's completion handler and a
 * check for a localhost URL on a high port. The asynchronous overload keeps its callback in a
 * field shared with the other part of the class. The handler is therefore created once and reused,
 * and it turns the framework's completion data into the operation's own event.
 */
namespace Agora.ReportDesk.Documents.Athena.EIFServices {
    using System;

    // The proxy members that its other parts call and that were not kept: the HelloWorld
    // operation (the server configuration's Test button), the second ServerRegisterValueGetAsync
    // overload and the local-file check of the generated constructor.
    public partial class Alrivik {

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/HelloWorld", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string HelloWorld() {
            // Sends an empty parameter list. Invoke blocks until the reply arrives, and a SOAP
            // fault surfaces as an exception instead of a results array.
            object[] results = this.Invoke("HelloWorld", new object[0]);
            return ((string)(results[0]));
        }

        public void ServerRegisterValueGetAsync(string SessionID, string Group, string Code, string DefaultValue, object userState) {
            if ((this.ServerRegisterValueGetOperationCompleted == null)) {
                this.ServerRegisterValueGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnServerRegisterValueGetOperationCompleted);
            }
            this.InvokeAsync("ServerRegisterValueGet", new object[] {
                        SessionID,
                        Group,
                        Code,
                        DefaultValue}, this.ServerRegisterValueGetOperationCompleted, userState);
        }

        private void OnServerRegisterValueGetOperationCompleted(object arg) {
            if ((this.ServerRegisterValueGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ServerRegisterValueGetCompletedEvent(this, new ServerRegisterValueGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        private bool IsLocalFileSystemWebService(string url) {
            if (((url == null) || (url == string.Empty))) {
                return false;
            }
            // A non-empty string that is not an absolute URI makes this constructor throw.
            System.Uri wsUri = new System.Uri(url);
            if (((wsUri.Port >= 1024) && (string.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) == 0))) {
                return true;
            }
            return false;
        }
    }
}

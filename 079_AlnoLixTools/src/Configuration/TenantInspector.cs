using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Dispatcher;

namespace AlnoLix.Tools.Configuration
{
	/// <summary>
	/// Passes the tenant of the service call in progress on to the services it calls, as the
	/// "Tenant" message header.
	/// </summary>
	public class TenantInspector : IClientMessageInspector
	{
		public const string HeaderName = "Tenant";
		public const string HeaderNamespace = "http://schemas.torvodex.com/tenant";

		/// <summary>
		/// The tenant of the current incoming service call, or null outside of one.
		/// </summary>
		public static string GetTenant()
		{
			OperationContext context = OperationContext.Current;
			if (context == null || context.IncomingMessageHeaders == null)
				return null;
			int index = context.IncomingMessageHeaders.FindHeader(HeaderName, HeaderNamespace);
			return index < 0 ? null : context.IncomingMessageHeaders.GetHeader<string>(index);
		}

		public object BeforeSendRequest(ref Message request, IClientChannel channel)
		{
			string tenant = GetTenant();
			if (!string.IsNullOrEmpty(tenant))
				request.Headers.Add(MessageHeader.CreateHeader(HeaderName, HeaderNamespace, tenant));
			return null;
		}

		public void AfterReceiveReply(ref Message reply, object correlationState)
		{
		}
	}
}

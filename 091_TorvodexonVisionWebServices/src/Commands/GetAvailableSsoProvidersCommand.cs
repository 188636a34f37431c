#region Using directives.

using System;
using System.Text;

using Torvodex.onVision.WSDataProvider;
using Torvodex.onVision.WSDataProvider.Schedules;

#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Returns all known Sso providers.
	/// </summary>
	public class GetAvailableSsoProvidersCommand : Command
	{
		public GetAvailableSsoProvidersCommand() : base()
		{
			this.m_sCommandId = "GetAvailableSsoProviders";
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
		}

		/// <summary>
		/// providers stays null when the server sends back an empty reply.
		/// </summary>
		public CommandStatus Execute (out SsoProviders providers)
		{
			providers = null;

			try
			{
				string response = string.Empty;
				base.Execute(out response);

				// server returns empty xml to client, if server cannot handle this command. i.e.:
				// torvodex server version is different to webservices version.
				if (!string.IsNullOrWhiteSpace(response))
				{
					providers = XmlObject.Load<SsoProviders>(response);
				}
			} 
			catch(Exception exc)
			{
				this.Result.AddError(exc);				
			}

			return this.Status;
		}
	}
}

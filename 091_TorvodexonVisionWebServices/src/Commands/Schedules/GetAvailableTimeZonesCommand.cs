/*
 * Runs the engine command "GetAvailableTimeZones", which has no parameters. Its Execute overload
 * loads the answer's payload into a TimeZones object through XmlObject.Load.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
using Torvodex.onVision.WSDataProvider;
using Torvodex.onVision.WSDataProvider.Schedules;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands.Schedules
{
	/// <summary>
	/// Engine command "GetAvailableTimeZones".
	/// </summary>
	public class GetAvailableTimeZonesCommand : Command
	{
		public GetAvailableTimeZonesCommand() : base()
		{
			this.m_sCommandId = "GetAvailableTimeZones";
		}

		/// <summary>
		/// Returns the status. result is filled only when the status is Success and the payload is
		/// non-empty, so a Warning leaves it at its default.
		/// </summary>
		public CommandStatus Execute(out TimeZones result)
		{
			result = default(TimeZones);
			try
			{
				string response;
				base.Execute(out response);
				if (this.Status == CommandStatus.Success && !string.IsNullOrEmpty(response))
					result = XmlObject.Load<TimeZones>(response);
			}
			catch (Exception exc)
			{
				// An exception from the engine call or from reading the XML is not thrown on. Its
				// message is added to Result, which sets the status to Error.
				this.Result.AddError(exc);
			}
			return this.Status;
		}
	}
}

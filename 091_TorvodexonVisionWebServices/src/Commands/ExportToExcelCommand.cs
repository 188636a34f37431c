/*
 * Builds the engine command "ExportToExcel". It adds no parameters of its own, so it sends only
 * the InstanceId element from the base class.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "ExportToExcel".
	/// </summary>
	public class ExportToExcelCommand : InstanceDependantCommand
	{
		public ExportToExcelCommand() : base()
		{
			this.m_sCommandId = "ExportToExcel";
		}
	}
}

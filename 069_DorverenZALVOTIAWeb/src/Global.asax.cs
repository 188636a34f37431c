/*
 * Starts a background ReportFileCleaner when the application starts and stops it when the
 * application ends. The three ReportFileCleaner settings are passed from appSettings as raw
 * strings. The other application and session events do nothing.
 */
using System;
using System.Configuration;
using Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile;

namespace Dorveren.ZALVOTIA.Web {

	public class Global : System.Web.HttpApplication {

		/// <summary>
		/// Stays null when any of the three settings is missing, which is why Application_End
		/// checks it before calling End.
		/// </summary>
		private ReportFileCleaner _reportFileCleaner;

		protected void Application_Start(object sender, EventArgs e) {
			string staleFileTimeSpan = ConfigurationManager.AppSettings["ReportFileCleaner.StaleFileTimeSpan"];
			string period = ConfigurationManager.AppSettings["ReportFileCleaner.Period"];
			string startJobTime = ConfigurationManager.AppSettings["ReportFileCleaner.StartJobTime"];

			if (staleFileTimeSpan != null && period != null && startJobTime != null) {
				_reportFileCleaner = new ReportFileCleaner(staleFileTimeSpan, period, startJobTime);
				_reportFileCleaner.Start();
			}
		}

		protected void Session_Start(object sender, EventArgs e) {

		}

		protected void Application_BeginRequest(object sender, EventArgs e) {

		}

		protected void Application_AuthenticateRequest(object sender, EventArgs e) {

		}

		protected void Application_Error(object sender, EventArgs e) {

		}

		protected void Session_End(object sender, EventArgs e) {

		}

		protected void Application_End(object sender, EventArgs e) {
			if (_reportFileCleaner != null) {
				_reportFileCleaner.End();
			}
		}
	}
}

using System;
using System.ComponentModel;
using System.Configuration.Install;
using System.ServiceProcess;
using System.Diagnostics;


using AlnoLix.Tools;

namespace AlnoLix.Log.Service
{
	public class LogService : System.ServiceProcess.ServiceBase
	{
        public const string Cap_LogServerStartFailed    = "failed to start";

		private Director m_refDirector = null;
        private System.ServiceProcess.ServiceController m_ServiceController;
        private System.ComponentModel.Container components;

		public LogService()
		{
			InitializeComponent();
			m_refDirector = new Director();
		}

		//-------------------------------------------------------------------------------
		// main entry point

		static void Main()
		{
			System.ServiceProcess.ServiceBase[] ServicesToRun;
			ServicesToRun = new System.ServiceProcess.ServiceBase[] { new LogService() };
			System.ServiceProcess.ServiceBase.Run(ServicesToRun);
		}


        /// <summary>
        /// The service name must equal the one LogServiceInstaller registers.
        /// </summary>
        private void InitializeComponent()
        {
            this.CanPauseAndContinue = true;
            this.CanShutdown = true;
            this.CanStop = true;
            this.CanPauseAndContinue = true;
            this.ServiceName = "Contoso10 BI Repository Log Service";

 
            this.m_ServiceController = new ServiceController();
            try
            {
                this.m_ServiceController.ServiceName = "Contoso10 BI Repository Log Service";
            }
            catch (System.NotImplementedException)
            {
                // Mono's service controller on Linux implements no name lookup; the controller is not used otherwise.
            }

		}

		protected override void Dispose( bool disposing )
		{
			try
			{ 
				if( disposing )
				{
					if (components != null) 
					{
						components.Dispose();
					}
					if( this.m_ServiceController != null )
					{
						this.m_ServiceController.Dispose();
						this.m_ServiceController = null;
					}					
				}
			}
			finally
			{
				base.Dispose( disposing );
			}
		}

 		/// <summary>
 		/// Errors from Director.Start are logged and rethrown, so the service fails to start
 		/// when the logging engine failed to start.
 		/// </summary>
 		protected override void OnStart(string[] args)
		{
			try
			{
				m_refDirector.Start();
			}
			catch(System.Exception ex)
			{
				this.EventLog.WriteEntry(Cap_LogServerStartFailed + ": " + ex.Message, EventLogEntryType.Error);
				throw;
			}
		}

		/// <summary>
		/// Stop errors are swallowed, so the service always reaches the stopped state.
		/// </summary>
		protected override void OnStop()
		{
			try
			{
				m_refDirector.Stop();
			}
			catch(System.Exception)
			{
			}
		}
        /// <summary>
        /// Pause is accepted but does nothing; the engine keeps running.
        /// </summary>
        protected override void OnPause()
        {
        }		
	}
}

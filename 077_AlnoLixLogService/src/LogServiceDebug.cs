/*
 * Registers a service under the "(Debug)" name with pause, continue, stop and shutdown enabled,
 * while every lifecycle handler is empty. The service can therefore be started, paused and stopped
 * without doing any logging work; its only state is the controller and container released in
 * Dispose.
 */
using System.ComponentModel;
using System.Configuration.Install;
using System.Diagnostics;
using System.ServiceProcess;

using AlnoLix.Tools;


namespace AlnoLix.Log.Service
{
    class LogServiceDebug : System.ServiceProcess.ServiceBase
    {
        private System.ComponentModel.Container components;
        private ServiceController m_ServiceController;

        public LogServiceDebug()
		{
			InitializeComponent();
		}
        private void InitializeComponent()
        {
            this.CanPauseAndContinue = true;
            this.CanShutdown        = true;
            this.CanStop            = true;
            this.ServiceName        = "Contoso10 BI Repository Log Service (Debug)";


            this.m_ServiceController = new ServiceController();
            this.m_ServiceController.ServiceName = "Contoso10 BI Repository Log Service (Debug)";
        }

        /// <summary>
        /// Disposes the container, if set, and the controller, then clears the field; the finally
        /// block ensures base cleanup runs even if one of these throws.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing)
                {
                    if (components != null)
                    {
                        components.Dispose();
                    }
                    if (this.m_ServiceController != null)
                    {
                        this.m_ServiceController.Dispose();
                        this.m_ServiceController = null;
                    }
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// Returning at once lets the service control manager move the service to running without
        /// starting anything.
        /// </summary>
        protected override void OnStart(string[] args)
        {
        }

        protected override void OnStop()
        {
        }
        protected override void OnPause()
        {
        }

		protected override void OnShutdown()
		{
			
		}
        
		protected override void OnContinue()
		{
			
		}
    }
}

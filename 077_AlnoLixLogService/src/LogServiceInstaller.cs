/*
 * Installs the process as a service named like LogService, running under the LocalSystem account.
 */
using System.Configuration.Install;
using System.ComponentModel;

namespace AlnoLix.Log.Service
{
    [RunInstaller(true)]
    public class LogServiceInstaller : System.Configuration.Install.Installer
    {
        private System.ServiceProcess.ServiceProcessInstaller m_ServiceProcessInstaller;
        private System.ServiceProcess.ServiceInstaller m_ServiceInstaller;
        
        public LogServiceInstaller()
        {
			InitializeComponent();
		}        

        /// <summary>
        /// Both installers go into Installers, so installing and uninstalling handle the process
        /// account and the service entry together.
        /// </summary>
        private void InitializeComponent()
        {
			m_ServiceProcessInstaller = new System.ServiceProcess.ServiceProcessInstaller();
			m_ServiceInstaller = new System.ServiceProcess.ServiceInstaller();

			// 
			// ServiceProcessInstaller
			// 			
			m_ServiceProcessInstaller.Account = System.ServiceProcess.ServiceAccount.LocalSystem;
			m_ServiceProcessInstaller.Password = null;
			m_ServiceProcessInstaller.Username = null;
			// 
			// ServiceInstaller
			// 



            m_ServiceInstaller.ServiceName = "Contoso10 BI Repository Log Service"; 


            Installers.AddRange(new System.Configuration.Install.Installer[] {
                                                                                      this.m_ServiceProcessInstaller,
                                                                                      this.m_ServiceInstaller });
		}      
    }
}

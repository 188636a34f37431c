/*
 * Adds or removes a custom data extension in the SQL Server Reporting Services report designer and
 * report server installs found on the machine, steered entirely by positional command line
 * arguments. Execute reads the arguments and probes HKLM registry keys to build lists of designer
 * config files, server config files and cartridge folders. It then walks each list, passing XML
 * files to the edit helpers, editing any rssrvpolicy.config beside them, and copying or deleting
 * the provider assemblies. The provider argument, lowercased, picks the steps: "alrivik" drives
 * the designer, server and policy work, and "alrivik2.0" drives the cartridge .xsl and
 * machine.config work. The logfile field is shared by every method through writeLog, so Execute
 * must set it before any logged message can reach the file.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;
using System.IO;
using Microsoft.Win32;

namespace DataProviderConfigTool
{
    /// <summary>
    /// One instance performs a whole run. It keeps only the log path between calls, and every other
    /// value travels as a local or a parameter.
    /// </summary>
    class UpdateConfig
    {
        /// <summary>
        /// Full path of the append-only log. Execute sets it once from the exe path argument, and
        /// writeLog reads it on every call.
        /// </summary>
        string logfile = "";

        /// <summary>
        /// Nothing is initialised here; all setup happens at the start of Execute.
        /// </summary>
        public UpdateConfig()
        {
        }
        /// <summary>
        /// Runs the full install or uninstall in one pass in a fixed order: arguments, registry
        /// probes, designer lists, server lists, cartridge folders, then machine.config. Index 0 of
        /// GetCommandLineArgs is the program itself, so user arguments occupy indexes 1 to 8. A run
        /// with fewer arguments throws IndexOutOfRangeException at the first missing index, before
        /// any file is touched.
        /// </summary>
        internal void Execute()
        {
            // This outer handler catches whatever the per-file handlers below do not. It shows a
            // message box and logs the error, and any steps already completed stay applied.
            try
            {
                /*********************/
                /* Get CommandLine Arguments */
                string[] commandLine = System.Environment.GetCommandLineArgs();
                // Convert.ToBoolean accepts "True" or "False" in any letter case and throws
                // FormatException on other text. True adds entries and copies files; false removes
                // them.
                bool install = Convert.ToBoolean(commandLine[1]);
                // The provider string does two jobs: it is the Name written into the Extension
                // elements, and, after ToLower, it is compared against "alrivik" and "alrivik2.0"
                // to choose which steps run.
                string provider = commandLine[2];
                // Becomes the Type attribute of the extension entry under the Data element.
                string type = commandLine[3];
                string dwf = commandLine[4];
                // Becomes the Type attribute of the extension entry under the Designer element,
                // through the DesignerType parameter.
                string img = commandLine[5];
                // Folder that holds the assemblies and the .xsl to copy, and the folder the log is
                // written to.
                string exePath = commandLine[6];
                // The key token and version are used only to build the type string of the
                // machine.config provider entry.
                string publicKeyToken = commandLine[7] != null ? commandLine[7] : "";
                string ver = commandLine[8] != null ? commandLine[8] : "1.0.0.0";

                /*********************/

                /**** Set up lists of files/directories we are interested in ****/
                logfile = exePath + "\\configLog.txt";
                // Collapses doubled separators when exePath ends in a backslash. For example,
                // "C:\Tool\" gives "C:\Tool\\configLog.txt", which becomes
                // "C:\Tool\configLog.txt". Only the log path is normalised this way.
                logfile = logfile.Replace("\\\\", "\\");

                // Designer config paths built from the Visual Studio 8.0 InstallDir.
                List<string> reportDesignerDev80List = new List<string>();
                // Designer config paths built from the SQL Server 80 client tools SQLPath.
                List<string> reportDesignerList = new List<string>();
                // Server config paths, one for each instance listed under Instance Names\RS.
                List<string> reportServerList = new List<string>();
                // Server config paths taken whole from the 80 Reporting Services RSConfigFilePath
                // value.
                List<string> reportServerDevList = new List<string>();
                // Cartridge folders that receive the .xsl when the provider is "alrivik2.0".
                List<string> cartridgeFolders = new List<string>();
                /***********************************************/
                //Construct a list of Report Designer and Server config files
                writeLog("Log started - " + DateTime.Now);
                
                // A single variable is reused for each registry probe. Each block closes the key
                // before the next OpenSubKey overwrites it, so no handle is left open.
                RegistryKey key = null;
                string path;
                string[] keys;
                string instanceName;

                //**************************
                //Check for Reporting Services 2000 Server
                key = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Microsoft\\Microsoft SQL Server\\80\\Reporting Services");
                // OpenSubKey returns null when the key is absent, so a product that is not
                // installed is skipped without error.
                if (key != null)
                {
                    if (key.GetValue("RSConfigFilePath") != null)
                    {
                        // This value is used as a complete file path. The other probes append a
                        // file name to a folder instead.
                        path = (string)key.GetValue("RSConfigFilePath");
                        reportServerDevList.Add(path);
                    }
                    key.Close();
                }
                //**************************
                //Check for Reporting Services 2005/2008 Server (64/32)
                key = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Microsoft\\Microsoft SQL Server\\Instance Names\\RS");
                if (key != null)
                {
                    // Each value's data, not its name, is used as the subkey under Microsoft SQL
                    // Server whose Setup key holds that instance's SQLPath.
                    keys = key.GetValueNames();
                    if (keys != null && keys.Length > 0)
                    {
                        for (int i = 0; i < keys.Length; i++)
                        {
                            if (key.GetValue(keys[i]) != null)
                            {
                                instanceName = (string)key.GetValue(keys[i]);
                                RegistryKey key2 = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Microsoft\\Microsoft SQL Server\\" + instanceName + "\\Setup");
                                if (key2 != null && key2.GetValue("SQLPath") != null)
                                {
                                    // No separator is added, so SQLPath is expected to end in a
                                    // backslash. For example, "D:\RS\" gives
                                    // "D:\RS\ReportServer\rsreportserver.config". The file's
                                    // existence is not checked here.
                                    reportServerList.Add((string)key2.GetValue("SQLPath") + "ReportServer\\rsreportserver.config");
                                }
                                // key2 is opened once per value inside the loop, so it is closed
                                // here rather than with the outer key.
                                if (key2 != null)
                                    key2.Close();
                            }
                        }
                    }
                    key.Close();
                }
                //**************************
                //Check for the Reporting Services 2000 Report Designer
                try
                {
                    // Only this probe has its own empty catch. A registry or IO error here leaves
                    // reportDesignerList empty, and the run continues.
                    key = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Microsoft\\Microsoft SQL Server\\80\\Tools\\ClientSetup");
                    if (key != null)
                    {
                        if (key.GetValue("SQLPath") != null)
                        {
                            path = (string)key.GetValue("SQLPath");
                            // Here a separator is added before the folder name. The config is
                            // listed only when the Report Designer folder exists.
                            if (Directory.Exists(path + "\\Report Designer"))
                            {
                                reportDesignerList.Add(path + "\\Report Designer\\RSReportDesigner.config");
                            }
                        }
                        key.Close();
                    }
                }
                catch (Exception) { }
                //**************************
                //Check for the VS2005 Report Designer
                key = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Microsoft\\VisualStudio\\8.0");
                if (key != null)
                {
                    if (key.GetValue("InstallDir") != null)
                    {
                        path = (string)key.GetValue("InstallDir");
                        // The file's existence is not checked, so the loops below receive this
                        // path whether or not the config is present.
                        reportDesignerDev80List.Add(path + "\\PrivateAssemblies\\RSReportDesigner.config");
                    }
                    key.Close();
                }
                //**************************

                //go through the configFile list and edit the entries
                foreach (string file in reportDesignerList)
                {
                    // Each file has its own try, so a failure on one install does not stop the
                    // others. Because the edit helpers catch and log their own errors, failures
                    // reaching the catch below come mainly from the File.Copy calls and the path
                    // handling.
                    try
                    {
                        //Only for signed fenteno
                        if (provider.ToLower() == "alrivik")
                        {
                            // In this list the config edit runs before the policy edit and the
                            // copy. If a copy then throws, the edited config has already been
                            // saved.
                            editDesignerConfigFile(install, file, provider, type, img);
                            //if there is a policy file - edit that too
                            FileInfo fInfo = new FileInfo(file);
                            // The policy file is looked for only in the same folder as the config
                            // file. If it is absent, the policy step is skipped.
                            string policyFile = fInfo.DirectoryName + "\\rssrvpolicy.config";

                            if (File.Exists(policyFile))
                            {
                                editPolicyFile(install, policyFile, "Fenteno Query Services");
                            }
                            if (install)
                            {
                                // Overwrite is true, so a reinstall replaces the existing
                                // assemblies. A missing source or a locked target throws to the
                                // catch below, and the second copy is then skipped.
                                File.Copy(exePath + "\\Agora.DataProvider.dll", fInfo.DirectoryName + "\\Agora.DataProvider.dll", true);
                                File.Copy(exePath + "\\Agora.ReportingServices.Extension.dll", fInfo.DirectoryName + "\\Agora.ReportingServices.Extension.dll", true);
                            }
                            else
                            {
                                // The deletes have their own try, so a locked assembly produces
                                // the restart advice instead of the generic copy message. A file
                                // that is already absent does not raise an error here.
                                try
                                {
                                    File.Delete(fInfo.DirectoryName + "\\Agora.ReportingServices.Extension.dll");
                                    File.Delete(fInfo.DirectoryName + "\\Agora.DataProvider.dll");
                                }
                                catch(Exception e)
                                {
                                    string message = "Unable to remove the Data Provider Dlls from Report Designer - " + fInfo.DirectoryName;
                                    message += "\n\nThe Data Provider assemblies may be in use by Reporting Services.  ";
                                    message += "Please restart Reporting Services and remove the Agora.Dataprovider.dll and Agora.ReportingServices.Extension.dll files from the Report Designer Directory.";
                                    MessageBox.Show(message);
                                    writeLog("Unable to remove Data Provider Dlls from Report Designer - " + fInfo.DirectoryName);
                                    writeLog("\t" + e.Message);
                                }
                            }
                        }
                    }
                    catch (Exception e)
                    {
                        // One message covers both install and uninstall failures. It names the
                        // folder of the config file, which is where the assemblies were being
                        // copied.
                        FileInfo file2 = new FileInfo(file);
                        string message = "Unable to copy the Data Provider Dlls to the Report Designer - " + file2.DirectoryName;
                        message += "\n\nThe Data Provider assemblies may be in use by Reporting Services.  ";
                        message += "\n\nThe Fenteno Data Provider assemblies may need to be copied to the Report Designer assembly location manually.";
                        MessageBox.Show(message);
                        writeLog("Unable to copy/remove Data Provider Dlls to Report Designer - " + file2.DirectoryName);
                        writeLog("\t" + e.Message);
                    }
                }
                
                // In this list "alrivik" gets only the policy edit and the file copy. Every other
                // provider gets only the designer config edit.
                foreach (string file in reportDesignerDev80List)
                {
                    // Same per-file isolation as the first designer loop. The comment above this
                    // loop describes how the work is split by provider.
                    try
                    {
                        //Only for signed fenteno
                        if (provider.ToLower() == "alrivik")
                        {
                            //if there is a policy file - edit that too
                            FileInfo fInfo = new FileInfo(file);
                            // For this list the policy file and the assemblies sit in the folder
                            // of the Visual Studio config, beside RSReportDesigner.config.
                            string policyFile = fInfo.DirectoryName + "\\rssrvpolicy.config";

                            if (File.Exists(policyFile))
                            {
                                editPolicyFile(install, policyFile, "Fenteno Query Services");
                            }
                            if (install)
                            {
                                // As in the first loop, a failure on the first copy skips the
                                // second, and the catch below reports it.
                                File.Copy(exePath + "\\Agora.DataProvider.dll", fInfo.DirectoryName + "\\Agora.DataProvider.dll", true);
                                File.Copy(exePath + "\\Agora.ReportingServices.Extension.dll", fInfo.DirectoryName + "\\Agora.ReportingServices.Extension.dll", true);
                            }
                            else
                            {
                                try
                                {
                                    File.Delete(fInfo.DirectoryName + "\\Agora.ReportingServices.Extension.dll");
                                    File.Delete(fInfo.DirectoryName + "\\Agora.DataProvider.dll");
                                }
                                catch(Exception e)
                                {
                                    string message = "Unable to remove the Data Provider Dlls from Report Designer - " + fInfo.DirectoryName;
                                    message += "\n\nThe Data Provider assemblies may be in use by Reporting Services.  ";
                                    message += "Please restart Reporting Services and remove the Agora.Dataprovider.dll and Agora.ReportingServices.Extension.dll files from the Report Designer Directory.";
                                    MessageBox.Show(message);
                                    writeLog("Unable to remove Data Provider Dlls from Report Designer - " + fInfo.DirectoryName);
                                    writeLog("\t" + e.Message);
                                }
                            }
                        }
                        else
                        {
                            // Providers other than "alrivik" get only the Extension entries. No
                            // policy change or file copy is made for them.
                            editDesignerConfigFile(install, file, provider, type, img);
                        }
                    }
                    catch (Exception e)
                    {
                        FileInfo file2 = new FileInfo(file);
                        string message = "Unable to copy the Data Provider Dlls to the Report Designer - " + file2.DirectoryName;
                        message += "\n\nThe Data Provider assemblies may be in use by Reporting Services.  ";
                        message += "\n\nThe Fenteno Data Provider assemblies may need to be copied to the Report Designer assembly location manually.";
                        MessageBox.Show(message);
                        writeLog("Unable to copy/remove Data Provider Dlls to Report Designer - " + file2.DirectoryName);
                        writeLog("\t" + e.Message);
                    }
                }

                // These are the server configs found through RSConfigFilePath. As with the first
                // designer list, every step here runs only for "alrivik".
                foreach (string file in reportServerDevList)
                {
                    // The per-file try keeps one failing server from stopping the rest. The
                    // messages here say Report Server rather than Report Designer.
                    try
                    {
                        //Only for signed fenteno
                        if (provider.ToLower() == "alrivik")
                        {
                            // The server edit writes only the Data extension entry, so img, passed
                            // here as DesignerType, has no effect on server configs.
                            editServerConfigFile(install, file, provider, type, img);
                            //if there is a policy file - edit that too
                            FileInfo fInfo = new FileInfo(file);
                            // The server's policy file is expected beside rsreportserver.config.
                            string policyFile = fInfo.DirectoryName + "\\rssrvpolicy.config";

                            if (File.Exists(policyFile))
                            {
                                editPolicyFile(install, policyFile, "Fenteno Query Services");
                            }
                            if (install)
                            {
                                // Server assemblies go into the bin subfolder of the config's
                                // folder, not beside the config as they do for the designer.
                                File.Copy(exePath + "\\Agora.DataProvider.dll", fInfo.DirectoryName + "\\bin\\Agora.DataProvider.dll", true);
                                File.Copy(exePath + "\\Agora.ReportingServices.Extension.dll", fInfo.DirectoryName + "\\bin\\Agora.ReportingServices.Extension.dll", true);
                            }
                            else
                            {
                                try
                                {
                                    // Paths mirror the copy targets above, so an uninstall removes
                                    // exactly what an install placed in bin.
                                    File.Delete(fInfo.DirectoryName + "\\bin\\Agora.ReportingServices.Extension.dll");
                                    File.Delete(fInfo.DirectoryName + "\\bin\\Agora.DataProvider.dll");
                                }
                                catch (Exception e)
                                {
                                    string message = "Unable to remove the Data Provider Dlls from the Report Server - " + fInfo.DirectoryName;
                                    message += "\n\nThe Data Provider assemblies may be in use by Reporting Services.  ";
                                    message += "Please restart Reporting Services and remove the Agora.Dataprovider.dll and Agora.ReportingServices.Extension.dll files from the Report Server Directory.";
                                    MessageBox.Show(message);
                                    writeLog("Unable to remove Data Provider Dlls in Report Server - " + fInfo.DirectoryName);
                                    writeLog("\t" + e.Message);
                                }
                            }
                        }
                    }
                    catch (Exception e)
                    {
                        // Failures from the bin copies or the path handling land here and are
                        // logged with the config's folder.
                        FileInfo file2 = new FileInfo(file);
                        string message = "Unable to copy the Data Provider Dlls to the Report Server - " + file2.DirectoryName;
                        message += "\n\nThe Data Provider assemblies may be in use by Reporting Services.  ";
                        message += "\n\nThe Fenteno Data Provider assemblies may need to be copied to the Report Server assembly location manually.";
                        MessageBox.Show(message);
                        writeLog("Unable to copy/remove Data Provider Dlls to Report Server folder - " + file2.DirectoryName);
                        writeLog("\t" + e.Message);
                    }
                }

                // These are the servers found per instance. "alrivik" gets the policy edit and
                // the file copy, and every other provider gets the server config edit.
                foreach (string file in reportServerList)
                {
                    // For per-instance servers, "alrivik" gets only the policy edit and the copy,
                    // and the config edit happens in the else branch.
                    try
                    {
                        //Only for signed fenteno
                        if (provider.ToLower() == "alrivik")
                        {
                            //if there is a policy file - edit that too
                            FileInfo fInfo = new FileInfo(file);
                            // The policy path is derived the same way as in the other loops, from
                            // the folder of each server's rsreportserver.config.
                            string policyFile = fInfo.DirectoryName + "\\rssrvpolicy.config";

                            if (File.Exists(policyFile))
                            {
                                editPolicyFile(install, policyFile, "Fenteno Query Services");
                            }
                            if (install)
                            {
                                // Same bin target as the RSConfigFilePath loop above.
                                File.Copy(exePath + "\\Agora.DataProvider.dll", fInfo.DirectoryName + "\\bin\\Agora.DataProvider.dll", true);
                                File.Copy(exePath + "\\Agora.ReportingServices.Extension.dll", fInfo.DirectoryName + "\\bin\\Agora.ReportingServices.Extension.dll", true);
                            }
                            else
                            {
                                try
                                {
                                    // The same removal pair as the previous server loop, with the
                                    // restart advice on failure.
                                    File.Delete(fInfo.DirectoryName + "\\bin\\Agora.ReportingServices.Extension.dll");
                                    File.Delete(fInfo.DirectoryName + "\\bin\\Agora.DataProvider.dll");
                                }
                                catch (Exception e)
                                {
                                    string message = "Unable to remove the Data Provider Dlls from the Report Server - " + fInfo.DirectoryName;
                                    message += "\n\nThe Data Provider assemblies may be in use by Reporting Services.  ";
                                    message += "Please restart Reporting Services and remove the Agora.Dataprovider.dll and Agora.ReportingServices.Extension.dll files from the Report Server Directory.";
                                    MessageBox.Show(message);
                                    writeLog("Unable to remove Data Provider Dlls in Report Server - " + fInfo.DirectoryName);
                                    writeLog("\t" + e.Message);
                                }
                            }
                        }
                        else
                        {
                            // Other providers get only the Data extension entry in each instance's
                            // server config.
                            editServerConfigFile(install, file, provider, type, img);
                        }
                    }
                    catch (Exception e)
                    {
                        // Logged and shown per instance, and the loop moves on to the next server.
                        FileInfo file2 = new FileInfo(file);
                        string message = "Unable to copy the Data Provider Dlls to the Report Server - " + file2.DirectoryName;
                        message += "\n\nThe Data Provider assemblies may be in use by Reporting Services.  ";
                        message += "\n\nThe Fenteno Data Provider assemblies may need to be copied to the Report Server assembly location manually.";
                        MessageBox.Show(message);
                        writeLog("Unable to copy/remove Data Provider Dlls to Report Server folder - " + file2.DirectoryName);
                        writeLog("\t" + e.Message);
                    }
                }
                /*************************************/
                /*** CARTRIDGE DIRECTORY PROCESSING ***/
                //////////////////////////////////////
                //Go through the Registry, installation components and add all the possible paths to the list.
                //2005 V8 Tools
                key = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Microsoft\\Microsoft SQL Server\\90");
                // Cartridge folders are gathered from up to four places; each registry-based one
                // is added only if its folder exists.
                if (key != null)
                {
                    // VerSpecificRootDir is joined without a separator, so it is expected to end
                    // in a backslash.
                    if (key.GetValue("VerSpecificRootDir") != null)
                    {
                        path = (string)key.GetValue("VerSpecificRootDir");
                        //VSTS Integrated Shell
                        if (Directory.Exists(path + "Tools\\Binn\\VSShell\\Common7\\IDE\\DataWarehouseDesigner\\UIRdmsCartridge"))
                        {
                            cartridgeFolders.Add(path + "Tools\\Binn\\VSShell\\Common7\\IDE\\DataWarehouseDesigner\\UIRdmsCartridge");
                        }
                    }
                    key.Close();
                }

                // Only the default-instance value MSSQLSERVER under OLAP is read; other value
                // names under this key are not looked at.
                key = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Microsoft\\Microsoft SQL Server\\Instance Names\\OLAP");
                if (key != null)
                {
                    if (key.GetValue("MSSQLSERVER") != null)
                    {
                        instanceName = (string)key.GetValue("MSSQLSERVER");
                        // The OLAP key is closed before the variable is reused for the Setup key.
                        // The close below then applies to whichever key is still held: the Setup
                        // key when it opened, or the OLAP key when MSSQLSERVER was missing.
                        key.Close();
                        key = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Microsoft\\Microsoft SQL Server\\" + instanceName + "\\Setup");
                        //AS 2000, 2005(32/64), 2008
                        if (key != null && key.GetValue("SQLPath") != null && Directory.Exists((string)key.GetValue("SQLPath") + "bin\\Cartridges"))
                        {
                            cartridgeFolders.Add((string)key.GetValue("SQLPath") + "bin\\Cartridges");
                        }
                    }
                    if (key != null)
                        key.Close();
                }

                // The same Visual Studio key is read a second time. Here InstallDir is joined with
                // no separator, unlike the designer path built earlier.
                key = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Microsoft\\VisualStudio\\8.0");
                if (key != null)
                {
                    if (key.GetValue("InstallDir") != null)
                    {
                        path = (string)key.GetValue("InstallDir");
                        if (Directory.Exists(path + "PrivateAssemblies\\DataWarehouseDesigner\\Cartridges"))
                        {
                            cartridgeFolders.Add(path + "PrivateAssemblies\\DataWarehouseDesigner\\Cartridges");
                        }
                    }
                    key.Close();
                }

                // This folder is added without an existence check. The install branch below tests
                // Directory.Exists before copying, and the uninstall branch relies on its silent
                // catch.
                cartridgeFolders.Add(Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) + "\\Ole db");

                //go through the cartridge folder list and edit the entries
                foreach(string path2 in cartridgeFolders)
                {
                    // Cartridge errors are only logged; no message box is shown for them.
                    try
                    {
                        //Only for fenteno 2.0
                        if (provider.ToLower() == "alrivik2.0")
                        {
                            // Only "alrivik2.0" touches cartridge folders. For "alrivik" and any
                            // other provider, this loop does nothing.
                            if (install)
                            {
                                if (Directory.Exists(path2))
                                {
                                    File.Copy(exePath + "\\Agora.xsl", path2 + "\\Agora.xsl", true);
                                }
                            }
                            else
                            {
                                //Silent delete without Exception Handling
                                try
                                {
                                    // Attributes such as ReadOnly are cleared first, because
                                    // File.Delete fails on a read-only file. A missing .xsl makes
                                    // SetAttributes throw, and that error is swallowed.
                                    File.SetAttributes(path2 + "\\Agora.xsl", FileAttributes.Normal);
                                    File.Delete(path2 + "\\Agora.xsl");
                                }
                                catch (Exception) { }
                            }
                        }
                        //Else do nothing - old providers xsl don't need to be added                         
                    }
                    catch (Exception e)
                    {
                        writeLog("Unable to copy/remove Data Provider Cartidge xsl to Cartridge folder - " + path2);
                        writeLog("\t" + e.Message);
                    }
                }

                /*************************************/
                /**** PROVIDER MACHINE CONFIG ENTRY ***/
                //////////////////////////////////////
                if (provider.ToLower() == "alrivik2.0")
                {
                    // The Windows folder is reached as the parent of the system folder. For
                    // example, C:\Windows\System32 gives
                    // C:\Windows\Microsoft.Net\Framework\v2.0.50727\CONFIG. Only the Framework
                    // folder is edited here, not Framework64.
                    DirectoryInfo sysDir = new DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.System));
                    string fx20Dir = sysDir.Parent.FullName + "\\Microsoft.Net\\Framework\\v2.0.50727\\CONFIG";
                    
                    // This call always removes first, matching entries by name only, so the
                    // differently spaced type string does not matter. Removing before adding means
                    // a reinstall does not leave two entries with the same name.
                    editMachineConfigFile(false, fx20Dir + "\\machine.config", "Fenteno Query Services", "Agora.DataProvider.V20", "Fenteno Query Services", 
                        "Agora.DataProvider.V20.LsAgProviderFactory, Agora.DataProvider.V20, Version=" + ver + ", Culture = neutral, PublicKeyToken = " + publicKeyToken);
                    
                    // With install true, this adds a fresh entry after the removal above. With
                    // install false, it runs a second removal.
                    editMachineConfigFile(install, fx20Dir + "\\machine.config", "Fenteno Query Services", "Agora.DataProvider.V20", "Fenteno Query Services",
                        "Agora.DataProvider.V20.LsAgProviderFactory, Agora.DataProvider.V20, Version=" + ver + ", Culture=neutral, PublicKeyToken=" + publicKeyToken);
                }

            }
            catch (Exception e)
            {
                // Reached for argument errors and for any registry or machine.config path error
                // outside the per-file handlers.
                MessageBox.Show("Cannot configure Reporting Services integration.\n" + e.Message);
                writeLog("\t" + e.Message);
            }
        }

        /// <summary>
        /// Recursively collects the paths of files matching a wildcard pattern such as "*.config"
        /// under currentDir, depth first. Each subdirectory's matches are added before the files in
        /// currentDir itself. Errors inside the recursion are swallowed; only the first
        /// GetDirectories call can throw to the caller.
        /// </summary>
        public void findFile(List<string> files, string searchFor, string currentDir)
        {
            string[] directories = Directory.GetDirectories(currentDir);
            try
            {
                foreach (string directory in directories)
                {
                    findFile(files, searchFor, directory);
                }
            }
            catch (Exception) 
            { 
            }
            try
            {
                // TopDirectoryOnly is used because the recursion above already covers the
                // subfolders.
                string[] dirFiles = Directory.GetFiles(currentDir, searchFor, SearchOption.TopDirectoryOnly);
                foreach (string file in dirFiles)
                {
                    files.Add(file);
                }
            }
            catch (Exception) 
            { 
            }
        }

        /// <summary>
        /// Recursively collects the paths of every directory below currentDir whose last name
        /// segment equals searchFor exactly, using case-sensitive comparison. Matches are added
        /// parent first, then descendants. currentDir itself is never tested.
        /// </summary>
        public void findDir(List<string> dirList, string searchFor, string currentDir)
        {
            string[] directories = Directory.GetDirectories(currentDir);
            try
            {
                foreach (string directory in directories)
                {
                    DirectoryInfo dirInfo = new DirectoryInfo(directory);
                    if (dirInfo.Name == searchFor)
                    {
                        dirList.Add(directory);
                    }
                    findDir(dirList, searchFor, directory);
                }
            }
            catch (Exception) 
            { 
            }
        }

        /// <summary>
        /// Opens an XML config and, on install, appends an Extension element with Name and Type
        /// under the first Data element and under the first Designer element. On uninstall, it
        /// removes the children of each whose Name matches. Install does not look for an existing
        /// entry, so two installs leave two entries. Any error is logged and the file is left
        /// unsaved.
        /// </summary>
        private void editDesignerConfigFile(bool install, string file, string ExtensionName, string DataType, string DesignerType)
        {
            try
            {
                XmlDocument xmlDoc = new XmlDocument();
                // A null resolver stops Load from fetching external DTDs or entities referenced by
                // the file.
                xmlDoc.XmlResolver = null;
                xmlDoc.Load(file);

                XmlNodeList list;
                XmlElement el;
                XmlAttribute attr;

                // Only the first Data element in document order is used. If there is none, Item(0)
                // is null, and the exception goes to the catch, so the file is not saved.
                list = xmlDoc.GetElementsByTagName("Data");

                if (install)
                {
                    el = xmlDoc.CreateElement("Extension");
                    attr = xmlDoc.CreateAttribute("Name");
                    attr.Value = ExtensionName;
                    el.Attributes.Append(attr);
                    attr = xmlDoc.CreateAttribute("Type");
                    attr.Value = DataType;
                    el.Attributes.Append(attr);
                    // The result looks like <Extension Name="provider" Type="type"/>, added as the
                    // last child.
                    list.Item(0).AppendChild(el);

                    list = xmlDoc.GetElementsByTagName("Designer");
                    el = xmlDoc.CreateElement("Extension");
                    attr = xmlDoc.CreateAttribute("Name");
                    attr.Value = ExtensionName;
                    el.Attributes.Append(attr);
                    attr = xmlDoc.CreateAttribute("Type");
                    attr.Value = DesignerType;
                    el.Attributes.Append(attr);
                    list.Item(0).AppendChild(el);
                }
                else
                {
                    foreach (XmlNode node in list.Item(0).ChildNodes)
                    {
                        // An Extension element with no Name attribute makes GetNamedItem return
                        // null, and the exception aborts the whole edit before Save.
                        if (node.Name == "Extension" && node.Attributes.GetNamedItem("Name").Value == ExtensionName)
                        {
                            list.Item(0).RemoveChild(node);
                        }
                    }

                    list = xmlDoc.GetElementsByTagName("Designer");
                    foreach (XmlNode node in list.Item(0).ChildNodes)
                    {
                        if (node.Name == "Extension" && node.Attributes.GetNamedItem("Name").Value == ExtensionName)
                        {
                            list.Item(0).RemoveChild(node);
                        }
                    }
                }
                // Save runs only when every step succeeded, so a failed edit leaves the file on
                // disk unchanged.
                xmlDoc.Save(file);
            }
            catch (Exception e)
            {
                writeLog("Error updating Designer Config File - " + file);
                writeLog("\t" + e.Message);
            }
        }

        /// <summary>
        /// Works like the designer edit but touches only the first Data element, adding or removing
        /// one Extension entry with the given Name.
        /// </summary>
        private void editServerConfigFile(bool install, string file, string ExtensionName, string DataType, string DesignerType)
        {
            try
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.XmlResolver = null;
                xmlDoc.Load(file);

                XmlNodeList list;
                XmlElement el;
                XmlAttribute attr;

                list = xmlDoc.GetElementsByTagName("Data");

                if (install)
                {
                    el = xmlDoc.CreateElement("Extension");
                    attr = xmlDoc.CreateAttribute("Name");
                    attr.Value = ExtensionName;
                    el.Attributes.Append(attr);
                    attr = xmlDoc.CreateAttribute("Type");
                    attr.Value = DataType;
                    el.Attributes.Append(attr);
                    list.Item(0).AppendChild(el);
                }
                else
                {
                    foreach (XmlNode node in list.Item(0).ChildNodes)
                    {
                        if (node.Name == "Extension" && node.Attributes.GetNamedItem("Name").Value == ExtensionName)
                        {
                            list.Item(0).RemoveChild(node);
                        }
                    }
                }
                xmlDoc.Save(file);
            }
            catch (Exception e)
            {
                writeLog("Error updating Server Config File - " + file);
                writeLog("\t" + e.Message);
            }
        }

        /// <summary>
        /// Adds an add element with name, invariant, description and type attributes under the
        /// first DbProviderFactories element, or removes add children whose name matches. A missing
        /// section sends the error to the log and leaves the file unsaved.
        /// </summary>
        private void editMachineConfigFile(bool install, string file, string providerName, string invariantName, string description, string DataType)
        {
            try
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.XmlResolver = null;
                xmlDoc.Load(file);

                XmlNodeList list;
                XmlElement el;
                XmlAttribute attr;

                list = xmlDoc.GetElementsByTagName("DbProviderFactories");

                if (install)
                {
                    el = xmlDoc.CreateElement("add");
                    attr = xmlDoc.CreateAttribute("name");
                    attr.Value = providerName;
                    el.Attributes.Append(attr);
                    attr = xmlDoc.CreateAttribute("invariant");
                    attr.Value = invariantName;
                    el.Attributes.Append(attr);
                    attr = xmlDoc.CreateAttribute("description");
                    attr.Value = description;
                    el.Attributes.Append(attr);
                    attr = xmlDoc.CreateAttribute("type");
                    attr.Value = DataType;
                    el.Attributes.Append(attr);
                    list.Item(0).AppendChild(el);
                }
                else
                {
                    // Entries are matched on the name attribute only, not on invariant or type.
                    foreach (XmlNode node in list.Item(0).ChildNodes)
                    {
                        if (node.Name == "add" && node.Attributes.GetNamedItem("name").Value == providerName)
                        {
                            list.Item(0).RemoveChild(node);
                        }
                    }
                }
                xmlDoc.Save(file);
            }
            catch (Exception e)
            {
                writeLog("Error updating Machine.config File - " + file);
                writeLog("\t" + e.Message);
            }
        }

        /// <summary>
        /// Adds or removes a code group named FentenoCodeGroup. It grants FullTrust to assemblies
        /// signed with the strong name key given in PublicKeyBlob.
        /// </summary>
        private void editPolicyFile(bool install, string file, string description)
        {
            // The document is created outside the try; only Load and the steps after it are
            // guarded.
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.XmlResolver = null;
            try
            {
                xmlDoc.Load(file);

                XmlNodeList list;
                XmlNode codeGroup;
                XmlElement el;
                XmlAttribute attr;


                list = xmlDoc.GetElementsByTagName("PolicyLevel");
                // Takes the first CodeGroup directly under the first PolicyLevel, which is the
                // root group that the new group is nested in. If either is missing, the null
                // causes an exception, which is logged.
                codeGroup = list.Item(0).SelectSingleNode("./CodeGroup");

                if (install)
                {
                    el = xmlDoc.CreateElement("CodeGroup");
                    attr = xmlDoc.CreateAttribute("class");
                    // A union group adds this group's permission set to whatever the other groups
                    // grant.
                    attr.Value = "UnionCodeGroup";
                    el.Attributes.Append(attr);
                    attr = xmlDoc.CreateAttribute("version");
                    attr.Value = "1";
                    el.Attributes.Append(attr);
                    attr = xmlDoc.CreateAttribute("PermissionSetName");
                    attr.Value = "FullTrust";
                    el.Attributes.Append(attr);
                    attr = xmlDoc.CreateAttribute("Name");
                    attr.Value = "FentenoCodeGroup";
                    el.Attributes.Append(attr);
                    attr = xmlDoc.CreateAttribute("Description");
                    attr.Value = "Fenteno Query Services Data Provider Code Group";
                    el.Attributes.Append(attr);

                    XmlElement membershipEl;
                    membershipEl = xmlDoc.CreateElement("IMembershipCondition");
                    attr = xmlDoc.CreateAttribute("class");
                    attr.Value = "StrongNameMembershipCondition";
                    membershipEl.Attributes.Append(attr);
                    attr = xmlDoc.CreateAttribute("version");
                    attr.Value = "1";
                    membershipEl.Attributes.Append(attr);

                    attr = xmlDoc.CreateAttribute("PublicKeyBlob");
                    // The key blob is fixed in code, so the membership condition does not depend
                    // on the publicKeyToken command line argument.
                    attr.Value = "002400000480000094000000060200000024000052534131000400000100010059B4FF9525EED55305D3975FC73696A9105D6A097B451C1EC835B0131A20A4BEC23C1C8048147B46BE577D59F8151FB4A67246E9A452B0EDB3CC3B64773CF2C16D2701230BDA5564D45ED735E29DE6358ED165C102D151BD61D139B51A2976AD6C0F053B40C5086D4C8883C1A586290A76CA5D58ECFBB82D3A8C8AFF529347C3";
                    membershipEl.Attributes.Append(attr);
                    el.AppendChild(membershipEl);

                    // Inserted after the root group's first child node, so it becomes the second
                    // child. If the root group has no children, FirstChild is null and InsertAfter
                    // places it at the start.
                    codeGroup.InsertAfter(el, codeGroup.FirstChild);
                }
                else
                {
                    foreach (XmlNode node in codeGroup.ChildNodes)
                    {
                        // Only direct children of the root group named FentenoCodeGroup are
                        // removed; nested groups elsewhere are not searched.
                        if (node.Name == "CodeGroup" && node.Attributes.GetNamedItem("Name").Value == "FentenoCodeGroup")
                        {
                            codeGroup.RemoveChild(node);
                        }
                    }
                }
                xmlDoc.Save(file);
            }
            catch (Exception e)
            {
                writeLog("Error updating Policy File - " + file);
                writeLog("\t" + e.Message);
            }
        }

        /// <summary>
        /// Appends one line to the log, creating the file first if needed. The file is opened and
        /// closed on every call, so earlier lines remain if the run stops part way. Any IO error,
        /// including an unset or invalid path, is dropped silently.
        /// </summary>
        public void writeLog(string message)
        {
            try
            {
                if (!File.Exists(logfile))
                    File.Create(logfile).Close();
                // AppendText opens the file for appending with UTF-8 text, and Close flushes the
                // line to disk.
                StreamWriter sw = File.AppendText(logfile);
                sw.WriteLine(message);
                sw.Close();
            }
            catch(Exception) 
            { 
            }
        }
    }
}

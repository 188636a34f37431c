/*
 * Wraps one COM document object that runs XML command strings. The object is created on the first
 * command and kept in a field until EndMISOVWEB. Both XmlNode overloads pass the node's outer XML
 * to the string overload. That overload logs the command with password elements masked, runs it on
 * the COM object and stores the XML result. It then scans that result for a report language and
 * sets it on the session's connector. EndMISOVWEB sends a logout command and an empty command,
 * releases the COM object and then resets the wrapper's state.
 */
using System;
using System.Xml;
using System.Web;
using System.Web.Security;
using System.Security;
using System.Security.Principal;
using System.Threading;
using Torvodex.onVision.InteropWebHost;
using Torvodex.onVision.ReportDialogs.PropertyBags;
using Torvodex.onVision.WebServices.Commands;
using AlnoLix.ServerLibrary;
using Torvodex.Common.Tools;
using Torvodex.Common.Configuration;
using System.Globalization;
using System.Text.RegularExpressions;

namespace Torvodex.onVision.WebServices
{
	public class MISOVWEBWrapper
	{
		/// <summary>
		/// Created lazily by the string ExecuteCommand. Null means no live object, which is what
		/// IsMISOVWEBAlive reports and what makes the next command create a new one.
		/// </summary>
		private DocumentClass m_refTorvodexOvWebDocumentObject;
		/// <summary>
		/// Result XML of the latest Execute call. It is reset to empty at the start of each command
		/// and read afterwards by UpdateReportLanguage.
		/// </summary>
		private string m_strCommandResult;
		
		public MISOVWEBWrapper()
		{
		}

		/// <summary>
		/// The HTML result and parameters produced by the command are discarded; only the result
		/// XML is returned.
		/// </summary>
		public string ExecuteCommand(XmlNode CmdNode)
		{
            string cmd = string.Empty;
            object htmlParams = null;
            return ExecuteCommand(CmdNode.OuterXml, ref cmd, ref htmlParams);
		}

		public string ExecuteCommand(XmlNode CmdNode, ref string refHtmlResult, ref object refHtmlParams)
		{
			return ExecuteCommand(CmdNode.OuterXml, ref refHtmlResult, ref refHtmlParams);
		}

		public void EndMISOVWEB(string sessionID, WindowsIdentity identity)
		{                  
            // When no object was ever created, nothing is sent or released, and the session count
            // is not decremented because the finally block is not reached.
            if (m_refTorvodexOvWebDocumentObject == null)
            {
                return;
            }

            WindowsImpersonationContext impersonationContext = null;

            try
			{
                LogOutCommand logoutCommand = null;

                // A failure while building the logout command is only logged; the empty command
                // and the COM release below still run.
                try
                {
                    logoutCommand = new LogOutCommand(sessionID);
                }
                catch (Exception ex)
                {
                    Log.WriteDebug(string.Format("MISOVWEBWrapper.EndMISOVWEB(): new LogOutCommand() raised Exception={0}", ex.ToString()));
                }

                if (logoutCommand != null)
                {
                    WindowsIdentity currentIdentity = WindowsIdentity.GetCurrent();
                    // When a different identity object is passed in, logout runs impersonating it.
                    // A failed impersonation is logged, and logout proceeds under the current
                    // identity.
                    if ((identity != null) && (identity != currentIdentity))
                    {                        
                        try
                        {
                            Log.WriteDebug(
                                string.Format("Trying to manually impersonate session '{0}' as User '{1}' for logoff.",
                                              sessionID ?? "?", identity != null ? identity.Name : "?"));
                            impersonationContext = identity.Impersonate();
                        }
                        catch (Exception)
                        {
                            Log.WriteDebug("Failed to manually impersonate session for logoff.");
                        }
                    }

                    try
                    {
                        string htmlResult = string.Empty;
                        object htmlParams = null;

                        // The field is non-null here, so ExecuteCommand reuses the existing object
                        // rather than creating a new one.
                        ExecuteCommand(logoutCommand.Xml, ref htmlResult, ref htmlParams);
                        Log.WriteDebug("MISOVWEBWrapper.EndMISOVWEB(): logoutCommand.Execute() succeeded!");
                    }
                    catch (Exception e)
                    {
                        Log.WriteDebug(string.Format("MISOVWEBWrapper.EndMISOVWEB(): logoutCommand.Execute() failed! Exception={0}", e.ToString()));
                    }
                }

                try
                {
                    string htmlResult = string.Empty;
                    object htmlParams = null;

                    // The empty command is sent as a separate call even when logout failed or was
                    // skipped; its failure is only logged.
                    ExecuteCommand(string.Empty, ref htmlResult, ref htmlParams);
                    Log.WriteDebug("MISOVWEBWrapper.EndMISOVWEB(): ExecuteCommand(\"\", ref sHtmlResult, ref oHtmlParams) succeeded!");
                }
                catch (Exception e)
                {
                    Log.WriteDebug(string.Format("MISOVWEBWrapper.EndMISOVWEB(): ExecuteCommand(\"\", ref sHtmlResult, ref oHtmlParams) failed! Exception={0}", e.ToString()));
                }


				try 
				{
                    int refCount = 0;
                    // ReleaseComObject returns the remaining reference count of the runtime
                    // wrapper. The loop repeats until it reaches zero; for example, a first return
                    // of 2 leads to two more releases.
                    refCount = System.Runtime.InteropServices.Marshal.ReleaseComObject(m_refTorvodexOvWebDocumentObject);
                    Log.WriteDebug(string.Format("MISOVWEBWrapper.EndMISOVWEB(): First Marshal.ReleaseComObject() returned nRefCount={0}", refCount.ToString()));

                    while (refCount > 0)
                    {
                        refCount = System.Runtime.InteropServices.Marshal.ReleaseComObject(m_refTorvodexOvWebDocumentObject);
                        Log.WriteDebug(string.Format("MISOVWEBWrapper.EndMISOVWEB(): Second Marshal.ReleaseComObject() returned nRefCount={0}", refCount.ToString()));
                    }
                    Log.WriteInfo(LogIDs.MISOVWEB_ReleaseCOMObject_Succeeded);
				}
                catch (Exception e)
                {
                    Log.WriteError(LogIDs.MISOVWEB_ReleaseCOMObject_Failed, e.ToString());
                }
			}
            catch (Exception e)
            {
                Log.WriteDebug(string.Format("MISOVWEBWrapper.EndMISOVWEB(): caught Exception={0}", e.ToString()));
            }
            finally
            {
                // This runs after any failure above, so the wrapper always reads as not alive
                // afterwards, and a later ExecuteCommand would create a fresh object.
                m_refTorvodexOvWebDocumentObject = null;

                TORVODEXConnector.DecrementSessionCount();

                // Undo restores the thread's previous identity before the context is disposed.
                if (impersonationContext != null)
                {
                    impersonationContext.Undo();
                    impersonationContext.Dispose();
                    impersonationContext = null;
                }

                // The passed identity is disposed here, so the caller must not use it after this
                // call.
                if (identity != null)
                {
                    identity.Dispose();
                    identity = null;
                }
            }
		}

		/// <summary>
		/// This method excute a OV command and return the result of this command. The detail 
		/// result will be set in the variable htmlResult. It's the message passed between Web Host and client.
		/// </summary>
		/// <param name="command">Command string, which contains a XML string</param>
		/// <returns>The result of the command</returns>
		public string ExecuteCommand(string command, ref string refHtmlResult, ref object refHtmlParams)
		{
			//return xml string
			m_strCommandResult = "";
			// Creation happens under the thread's current Windows identity, which is then stored
			// in session state. This needs HttpContext.Current and its session to be available.
			if (m_refTorvodexOvWebDocumentObject == null)
			{
                try
                {
                    // The timing scope is disposed in the finally block, so creation time is
                    // logged whether or not creation succeeds.
                    IDisposable logDisposable = Log.WriteTimed(LogIDs.OVCommandExecutionTime, "Creating MISOVWEB.DocumentClass.");

                    try
                    {
                        Log.WriteDebug("DCOM creation - current identity: " + WindowsIdentity.GetCurrent().Name
                                       + ", Thread: " + Thread.CurrentThread.ManagedThreadId + ".");

                        m_refTorvodexOvWebDocumentObject = new DocumentClass();
                        Log.WriteInfo(LogIDs.MISOVWEB_DocumentClass_Creation_Succeeded);

                        WindowsIdentity identity = WindowsIdentity.GetCurrent();
                        HttpContext.Current.Session["WindowsIdentity"] = identity;
                    }
                    finally
                    {
                        if (logDisposable != null)
                        {
                            logDisposable.Dispose();
                        }
                    }
                }
                catch (Exception ex)
                {
                    Log.WriteError(LogIDs.MISOVWEB_DocumentClass_Creation_Failed, ex.ToString());
                    // The original exception is only logged; callers see a
                    // MISOVWEBDCOMCreationException without the details.
                    throw new MISOVWEBDCOMCreationException();
                }
			}

			//Process Command 
			//Execute first parameter provides commands(xml)
			//Execute 2nd parameter return the command's result(xml)
            using (Log.WriteTimed(LogIDs.OVCommandExecutionTime, "Executing web command."))
            {

                try
                {
                    string maskedCommandToLog = "";
                    // Masking affects only the logged copy; the command itself is sent unchanged.
                    // For Login, only the password element is masked.
                    if (Regex.IsMatch(command, "ov_command id=\"Login\""))
                    {
                        maskedCommandToLog = Regex.Replace(command, "<password>.*<\\/password>", "<password>********</password>");
                    }
                    else if (Regex.IsMatch(command, "ov_command (id|name)=\"ChangePassword\""))
                    {
                        maskedCommandToLog = Regex.Replace(command, "<old_password>.*<\\/old_password>", "<old_password>********</old_password>");
                        maskedCommandToLog = Regex.Replace(maskedCommandToLog, "<new_password>.*<\\/new_password>", "<new_password>********</new_password>");
                        maskedCommandToLog = Regex.Replace(maskedCommandToLog, "<confirmed_password>.*<\\/confirmed_password>", "<confirmed_password>********</confirmed_password>");
                    }
                    else if (Regex.IsMatch(command, "ov_command name=\"ChangeAliasPasswords\"") || Regex.IsMatch(command, "ov_command name=\"ChangeTmpAliasPasswords\""))
                    {
                        maskedCommandToLog = Regex.Replace(command, "<old_password>.*<\\/old_password>", "<old_password>********</old_password>");
                        maskedCommandToLog = Regex.Replace(maskedCommandToLog, "<new_password>.*<\\/new_password>", "<new_password>********</new_password>");
                        maskedCommandToLog = Regex.Replace(maskedCommandToLog, "<confirmed_password>.*<\\/confirmed_password>", "<confirmed_password>********</confirmed_password>");
                        maskedCommandToLog = Regex.Replace(maskedCommandToLog, "<store_password>.*<\\/store_password>", "<store_password>********</store_password>");
                    }

                    // The masked copy stays empty unless one of the masking branches above
                    // matched, in which case the masked text is logged instead of the raw command.
                    if (maskedCommandToLog == "")
                        Log.WriteInfo(LogIDs.MISOVWEBCommandIsSent, command);
                    else
                        Log.WriteInfo(LogIDs.MISOVWEBCommandIsSent, maskedCommandToLog);
                }
                catch (Exception e)
                {
                    // A masking or logging failure skips the log entry only; execution continues
                    // below.
                    Log.WriteDebug("Filter password in ov_command failed:" + e.ToString());
                }

                try 
                {
                    Log.WriteDebug("DCOM call - current identity: " + WindowsIdentity.GetCurrent().Name
                                   + ", Thread: " + Thread.CurrentThread.ManagedThreadId + ".");
                    // Execute writes the result XML into the field and fills the caller's HTML
                    // result and parameters through the ref arguments.
                    m_refTorvodexOvWebDocumentObject.Execute(command, out m_strCommandResult, out refHtmlResult, out refHtmlParams);

                    // Log the result
                    Log.WriteInfo(LogIDs.MISOVWEBCommandIsReceived, m_strCommandResult);

                    // Must follow Execute, because it parses the result just stored in the field.
                    this.UpdateReportLanguage();
                }
                catch ( Exception e )
                {
                    Log.WriteInfo(LogIDs.MISOVWEBCommandException, e.ToString() );
                    // Any failure in this block is replaced by WebHostExecuteCommandException; the
                    // details exist only in the info log.
                    throw new WebHostExecuteCommandException();
                }
                return m_strCommandResult;
            }
		}
		protected void UpdateReportLanguage()
		{
            try
            {
                // Without a session variables instance, there is no connector to update.
                TORVODEXSessionVariables msv = TORVODEXSessionVariables.Instance;
                if (msv == null)
                    return;

                string commandResult = this.m_strCommandResult;

                if (string.IsNullOrEmpty(commandResult))
                    return;

                // The lazy pattern takes each element separately, and only the first match is
                // used. Matching ignores case and may span line breaks.
                MatchCollection matches = Regex.Matches(commandResult, @"<ReportLanguage>.*?</ReportLanguage>", RegexOptions.IgnoreCase | RegexOptions.Singleline | RegexOptions.IgnorePatternWhitespace);
                if (matches.Count > 0)
                {
                    Match match = matches[0];


                    // The inner text lies between the first '>' and the last '<'. For
                    // "<ReportLanguage>1031</ReportLanguage>", startIndex is 16 and endIndex is
                    // 20, giving "1031".
                    int startIndex = match.Value.IndexOf('>') + 1; // 1 is the length of ">" string
                    int endIndex = match.Value.LastIndexOf('<');

                    // An empty element gives endIndex equal to startIndex and leaves the language
                    // unchanged.
                    if (endIndex > startIndex)
                    {
                        string strCultureLcid = match.Value.Substring(startIndex, endIndex - startIndex);
                        // Non-numeric text or an unknown culture number throws; the exception is
                        // swallowed below, and the previous language stays.
                        int cultureLcid = int.Parse(strCultureLcid);
                        CultureInfo cultureRpt = CultureInfo.GetCultureInfo(cultureLcid);
                        msv.CurrentTorvodexConnector.ReportLanguage = cultureRpt;
                    }
                }
            }
            catch (Exception)
            {
            }
        }

		public bool IsMISOVWEBAlive
		{
			get
			{
				// Reflects only whether the field is set; the COM object itself is not queried.
				if ( m_refTorvodexOvWebDocumentObject != null )
				{
					return true;
				}
				else
				{
					return false;
				}
			}
		}
	}

    public class General
    {
        public General()
        {
        }


        /// <summary>
        /// Returns a new page on each call, centered both ways, using the folder name, with no
        /// specific report and empty text.
        /// </summary>
        public SimplePage GetDefaultFolderPrintCoverPage()
        {
            return new SimplePage
                               {
                                   UseSpecificReport = false,
                                   SpecificReport = null,
                                   UseFolderName = true,
                                   PageText = "",
                                   HorizontalAlignment = System.Windows.Forms.HorizontalAlignment.Center,
                                   VerticalAlignment = System.Windows.Forms.VisualStyles.VerticalAlignment.Center
                               };
        }
    }
}

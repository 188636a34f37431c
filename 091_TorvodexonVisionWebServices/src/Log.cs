/*
 * Logging front end for the web client: LogIDs numbers the entries, and Log forwards them to the
 * static LOG of AlnoLix, passing each id as its number. Two methods differ: WriteError puts the
 * id's name into the text instead, and both WriteDebug overloads always log under the Exception
 * id.
 */
using System;
using AlnoLix.Tools.Log;

namespace Torvodex.onVision.WebServices
{
	/// <summary>
	/// Ids of the web client's log entries.
	/// </summary>
	public enum LogIDs
	{
		/// <summary>
		/// Only this member has an explicit value, and each later one is one more than the member
		/// before. OVCommandExecutionTime is therefore 9101, and inserting a member anywhere shifts
		/// the numbers of every member after it.
		/// </summary>
		Exception = 9100,
		OVCommandExecutionTime, MISOVWEBCommandIsSent, MISOVWEBCommandIsReceived, MISOVWEBCommandException,
		MISOVWEB_DocumentClass_Creation_Succeeded, MISOVWEB_DocumentClass_Creation_Failed,
		MISOVWEB_ReleaseCOMObject_Succeeded, MISOVWEB_ReleaseCOMObject_Failed,
		EnteringEmptyPageLoad, LeavingEmptyPageLoad, EmptyPageQueryString, EmptyShowLoginControl, EmptyShowReport,
		EmptyLoadReport, EmptyLoadPdf, EmptyLogout, EmptyRestart, EmptyShutdown, EmptyHandleError, EmptyThrowError,
		EmptyChangeCOSPassword, EmptyChangeDbAliasPasswords, EmptyChangeControlSelection, EmptyChangePOVSelection,
		EmptyExecuteButtonClick, EmptyExecuteDirectLink, EmptyDirectLinkFailure, EmptyExecuteDoAction,
		EmptyExecuteFinishAction, EmptyExecuteGoBack, EmptyExecuteWriteBack, EmptyExportToExcel,
		EmptyHandleDynamicListView, EmptyPreparePortalIntegration, EmptySaveValuePortalIntegration,
		EmptyReceiveUnknownCommand, EmptySelectPickListManagerElement, EmptyShowPickListManagerResult,
		ShowTree, DontShowTree,
		EnteringTitleBarPageLoad, LeavingTitleBarPageLoad, EnteringTitlebarPdfLoad, EnableTitleBarForPdfLoad,
		EnteringAddAuthenticationSystems, LeavingAddAuthenticationSystems, EnteringFillProjects, LeavingFillProjects,
		EnteringFillReportCatalogs, LeavingFillReportCatalogs, EnteringOnProjectChanged, LeavingOnProjectChanged,
		LeavingDoConnect, LoginCantGetProjects,
		PLMReadQuerystring, PLMShowInitialPickList, PLMShowPickList, PLMSetData, PLMGetAttributeValue, PLMOKClicked,
		PLMCancelClicked, PLMExpand, PLMStartExpand, PLMCollapse, PLMStartCollapse, PLMSearch, PLMStartSearch,
		PLMSelectAll, PLMUnselectAll, PLMSortAsc, PLMSortDesc, PLMError
	}

	/// <summary>
	/// The web client's log: writes through the AlnoLix log (AlnoLix.Tools.Log.LOG).
	/// </summary>
	public static class Log
	{
		public static void WriteDebug(string text)
		{
			// Debug text always goes out under id 9100, whatever it concerns.
			LOG.WriteDebug((int)LogIDs.Exception, text);
		}

		public static void WriteDebug(Exception exception)
		{
			// A null exception is written as an empty entry. Otherwise ToString gives the type,
			// message and stack trace, including inner exceptions.
			LOG.WriteDebug((int)LogIDs.Exception, exception == null ? string.Empty : exception.ToString());
		}

		public static void WriteInfo(LogIDs id, params string[] text)
		{
			LOG.WriteInfo((int)id, text);
		}

		public static void WriteError(LogIDs id, params string[] text)
		{
			// The id converts to its name, not its number. WriteError(LogIDs.PLMError, "a", "b")
			// writes "PLMError: a b", and a null array writes "PLMError: ".
			LOG.WriteError(new string[] { id + ": " + string.Join(" ", text ?? new string[0]) });
		}

		public static IDisposable WriteTimed(LogIDs id, string format, params object[] args)
		{
			// Without args the format goes out as given, so braces stay literal: WriteTimed(id,
			// "{0}") logs "{0}". With args, a format that does not match them makes string.Format
			// throw FormatException.
			return LOG.WriteDebugTimed((int)id, args == null || args.Length == 0 ? format : string.Format(format, args));
		}
	}
}

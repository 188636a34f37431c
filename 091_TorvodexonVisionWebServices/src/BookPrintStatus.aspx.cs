/*
 * Answers a client's polling request about a running book print with a small XML document under an
 * int root element. Page_Load builds a BookPrintProgress command from the session's instance id
 * and output file settings, executes it, and writes the result as XML. On success or warning the
 * reply carries index, estimated count, file name, current report and finished flag. On failure it
 * echoes the caller's index, sends -1 as the count and a shortened error text. When the job has
 * finished, GetFileToDownload may swap a one-entry zip for the extracted PDF.
 */
using System;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Xml.Serialization;
using Torvodex.onVision.WebServices;
using Torvodex.onVision.WebServices.Commands;
using Torvodex.onVision.WSDataProvider;
using Torvodex.onVision.WebServices.Application.Classes;
using ICSharpCode.SharpZipLib.Zip;

public class Forms_BookPrintStatus : System.Web.UI.Page
{
	protected System.Web.UI.HtmlControls.HtmlForm form1;

	protected void Page_Load(object sender, System.EventArgs e)
	{
		ProgressInfo answer = null;
		string PDFFilename = string.Empty;

		// generate XML-String for result
		String sResult = "<?xml version=\"1.0\" encoding=\"utf-8\"?>\n<int>";
		String sEndInt = "</int>";

		try
		{
			// is user cancelling the request?
			if (Request.QueryString.Get("cancel") != null)
			{
				Log.WriteDebug("BookPrint: Status: cancelled request.");
			}
			else
			{
				// get progress from worker thread and format as xml response
				Torvodex.onVision.WebServices.Commands.BookPrintProgress bookPrintProgress = new Torvodex.onVision.WebServices.Commands.BookPrintProgress();
				bookPrintProgress.InstanceId = TORVODEXSessionVariables.Instance.CurrentInstanceIdWhileBookPrintWizard;
				bookPrintProgress.OutputFileName = TORVODEXSessionVariables.Instance.BookPrintOutputFileName;
				bookPrintProgress.OutputFileExtension = TORVODEXSessionVariables.Instance.BookPrintOutputFileExtension;
				bookPrintProgress.OutputPath = "../temp";

				Torvodex.onVision.WebServices.Commands.CommandStatus commandStatus = CommandStatus.None;
				// Execute fills answer and may replace PDFFilename; answer is read only under
				// Success or Warning below.
				commandStatus = bookPrintProgress.Execute(out answer, ref PDFFilename);

				if (commandStatus == CommandStatus.Success || commandStatus == CommandStatus.Warning)
				{
					if (answer.finished)
					{
						// Only a finished job is checked for a one-report zip, so while the job
						// runs the file name sent is the one the command returned.
						PDFFilename = GetFileToDownload(PDFFilename);
					}

					sResult += "<currentIndex>" + answer.currentIndex.ToString() + "</currentIndex>\n";
					sResult += "<estimatedCount>" + answer.estimatedCount.ToString() + "</estimatedCount>\n";
					// Values are HTML-encoded so characters such as < and & cannot break the XML
					// reply.
					sResult += "<sPDFFilename>" + Server.HtmlEncode(PDFFilename) + "</sPDFFilename>\n";

					if (commandStatus == CommandStatus.Warning)
					{
						sResult += "<ErrDescription>" + Server.HtmlEncode(bookPrintProgress.ErrorDescription) + "</ErrDescription>\n";
					}

					sResult += "<currentReport>" + Server.HtmlEncode(answer.currentReport) + "</currentReport>\n";
					sResult += "<finished>" + answer.finished.ToString() + "</finished>\n";

					sResult += sEndInt;
				}
				else
				{
					// No answer from the command is used on this path: the i query value is echoed
					// back as the index and -1 is sent as the count.
					sResult += "<currentIndex>" + Server.HtmlEncode(Request.QueryString.Get("i")) + "</currentIndex>\n";
					sResult += "<estimatedCount>-1</estimatedCount>\n";
					sResult += "<sPDFFilename></sPDFFilename>\n";
					sResult += "<ErrDescription>" + Server.HtmlEncode(TrimmMessage(bookPrintProgress.ErrorDescription)) + "</ErrDescription>\n";

					sResult += "<currentReport></currentReport>\n";
					sResult += "<finished>" + (false).ToString() + "</finished>\n";
					sResult += sEndInt;
				}

				Response.Clear();
				// Caching is switched off on client and server so each poll reaches the page and
				// sees fresh progress.
				Response.Cache.SetCacheability(HttpCacheability.NoCache);
				Response.Cache.SetNoServerCaching();
				Response.ContentType = "text/xml";
				Response.Charset = "utf-8";
				Response.Write(sResult);
				// Response.End stops the request by raising ThreadAbortException, which the empty
				// catch below swallows.
				Response.End();
			}

			// Reached only on the cancel path, because Response.End aborts the thread before this
			// line on the other path.
			Log.WriteDebug("BookPrint: Status: " + sResult);
		}
		catch (System.Threading.ThreadAbortException)
		{
		}
		catch (Exception ex)
		{
			// Other exceptions are logged and not rethrown.
			Log.WriteDebug("BookPrint: Status: " + ex.ToString());
		}
	}

	/// <summary>
	/// When there was only one report in book print result, 
	/// we provide a way to return a pdf instead of a zip-file.
	/// </summary>
	private string GetFileToDownload(string originalFileName)
	{
		TORVODEXConnector torvodexConnector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;

		// Counts the entries in the zip inside the connector's working folder; with exactly one
		// entry it is extracted as the session's output name plus .pdf, and the returned name has
		// its last three characters replaced, so book.zip becomes book.pdf. Any other count
		// returns the name unchanged.
		int result = Util.NumberOfFilesInZipFile(torvodexConnector.WorkingFolderPath, originalFileName);
		if (result == 1)
		{
			string newFilename = TORVODEXSessionVariables.Instance.BookPrintOutputFileName + ".pdf";
			Util.UnZipSingleFile(torvodexConnector.WorkingFolderPath, originalFileName, newFilename);

			// New filename.
			originalFileName = originalFileName.Substring(0, originalFileName.Length - 3) + "pdf";
		}

		return originalFileName;
	}

	/// <summary>
	/// Trimm a text with new lines to max 25 new lines.
	/// </summary>
	private string TrimmMessage(string message)
	{

		// Splits only on CRLF; with 25 lines or fewer the text is returned as is. For 30 lines the
		// first 25 are kept, each followed by CRLF, and a blank line and an ellipsis are added
		// after them.
		string[] tokens = message.Split(new string[] {"\r\n"}, StringSplitOptions.None);
		if (tokens.Length <= 25)
		{
			return message;
		}

		string newMessage = string.Empty;
		for (int i = 0; i < 25; i++)
		{
			newMessage += tokens[i] + "\r\n";
		}

		return newMessage + "\r\n...";
	}
}

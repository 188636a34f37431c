/*
 * Polls the server for the state of a running book print. Callers set the output path, file name
 * and extension through write-only properties, then call Execute. Execute runs the base command,
 * hands back the joined output path and, when the result is a four-element array, copies that
 * array into a ProgressInfo.
 */
#region Using directives.

using System;
using System.Text;

#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	public class BookPrintProgress : BookPrintCommand
	{
		string m_sOutputFileName;
		string m_sOutputFileExtension;
		string m_sOutputPath;

		public BookPrintProgress()
		{
			this.m_sCommandId = "BookPrintWizard_GetProgress";
			this.m_sDescription = "Checks for the progress bar the status of the current Book Print operation.";
		}

		public string OutputFileName
		{
			set { this.m_sOutputFileName = value;  }
		}

		public string OutputFileExtension
		{
			set { this.m_sOutputFileExtension = value;  }
		}

		public string OutputPath
		{
			set { this.m_sOutputPath = value;  }
		}

		string OutputFile
		{
			get 
			{ 
				// Joined with a slash and a dot: path C:/out, name book and extension pdf give
				// C:/out/book.pdf; unset parts count as empty, giving /. when none is set.
				return this.m_sOutputPath + "/" + this.m_sOutputFileName + "." + this.m_sOutputFileExtension; 
			}
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren (ref buffer);
		}
		
		public CommandStatus Execute (out ProgressInfo progress, ref string pdfFileName)
		{
			progress = null;
			pdfFileName = string.Empty;

			try
			{
				String response = string.Empty;
				object result = null;
				base.Execute(out response, out result);
				// Set only after base.Execute returns, so a throwing call leaves pdfFileName
				// empty.
				pdfFileName = this.OutputFile;

				if (result is Array)
				{
					// Elements are read as int, int, string, bool in that order; a wrong type
					// throws, is recorded in Result and leaves progress partly filled, and the
					// method still returns Success.
					if (((Array)result).GetLength(0) == 4)
					{
						// fill progress info
						progress = new ProgressInfo();
						progress.currentIndex = (Int32)((Array)result).GetValue(0);
						progress.estimatedCount = (Int32)((Array)result).GetValue(1);
						progress.currentReport = (String)((Array)result).GetValue(2);
						progress.finished = (Boolean)((Array)result).GetValue(3);
					}
				}
			}
			catch(Exception exc)
			{
				this.Result.AddError(exc);				
			}    
          
			return CommandStatus.Success;
        }		
	}
}

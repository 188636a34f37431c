/*
 * Implements a wizard step in which the user chooses between the current report and a predefined
 * report book. The choice is posted back in hidden fields: hiddenRadioButton holds 0 for the
 * current report or 1 for a book, and hiddenSelectedReportBook holds the book GUID. On first load
 * the texts are localized and the hidden fields are cleared. ValidateAndSaveData later stores the
 * choice in session variables and, in the book case, raises HasValidData. ValidateData checks the
 * same fields without saving anything or showing messages.
 */
using System;
using Torvodex.onVision.WebServices;
using Resources;


public class Controls_SelectReportBookControl : System.Web.UI.UserControl
{
	#region Constants

	private const string c_sLogMsgPageLoad = "SelectReportBookControl: Let's localize";
	private const string c_sLogMsgValidateData = "SelectReportBookControl: Validating data";
	private const string c_sLogMsgNoSelectedReportBook = "SelectReportBookControl: No Report Book is selected";
	private const string c_sLogMsgSelectedReportBook = "SelectReportBookControl: Report Book with GUID '{0}' is selected";
	private const string c_sLogMsgLocalizeSite = "SelectReportBookControl: LocalizeSite() is called";
	private const string c_sLogMsgThrowEvent = "SelectReportBookControl: event 'HasValidData' is thrown";
	private const string c_sLogMsgWriteErrorMessage = "SelectReportBookControl: write error message '{0}'";
	private const string c_sLogMsgCheckStatus = "SelectReportBookControl: Check, if data are valid";


	#endregion

	#region Controls

	protected System.Web.UI.WebControls.Panel Panel1;
	protected System.Web.UI.WebControls.Label lblSelectReportBook;
	protected System.Web.UI.WebControls.Label lblDescription;
	protected System.Web.UI.HtmlControls.HtmlGenericControl lblCurrentReportRadioButton;
	protected System.Web.UI.HtmlControls.HtmlGenericControl lblReportBookRadioButton;
	protected System.Web.UI.HtmlControls.HtmlGenericControl yuiTreeContainerDiv;
	protected System.Web.UI.HtmlControls.HtmlInputHidden hiddenRadioButton;
	protected System.Web.UI.HtmlControls.HtmlInputHidden hiddenSelectedReportBook;
	protected System.Web.UI.HtmlControls.HtmlInputHidden hiddenInitialized;
	protected System.Web.UI.HtmlControls.HtmlInputHidden hiddenHasCurrentReport;

	#endregion

	#region Properties

	public event HasValidDataEventHandler HasValidData;

	/// <summary>
	/// Raises HasValidData only when a handler is subscribed, so an event with no subscribers is
	/// never invoked.
	/// </summary>
	protected virtual void OnHasValidData(ValidDataEventArgs e)
	{
		if (HasValidData != null)
		{
			Log.WriteDebug(c_sLogMsgThrowEvent);
			HasValidData(this, e);
		}
	}

	#endregion

	protected void Page_Load(object sender, EventArgs e)
	{
		try
		{
			// Only the first request localizes the texts and resets the hidden fields, so values
			// the client posts back are kept on later postbacks.
			if (!IsPostBack)
			{
				Log.WriteDebug(c_sLogMsgPageLoad);

				// Localize all texts on this page
				LocalizeSite();

				SetInitialValues();
			}
		}
		catch (Exception ex)
		{
			Log.WriteDebug(ex);
		}

	}

	private void LocalizeSite()
	{
		Log.WriteDebug(c_sLogMsgLocalizeSite);

		lblSelectReportBook.Text = Strings.LABEL_SELECT_REPORT_OR_REPORT_BOOK_CAPTION;
		lblReportBookRadioButton.InnerText = Strings.LABEL_BOOK_PRINT_WIZARD_REPORT_BOOK_RADIO_BUTTON;
		lblCurrentReportRadioButton.InnerText = Strings.LABEL_BOOK_PRINT_WIZARD_CURRENT_REPORT_RADIO_BUTTON;

		// The description is written only when the report book settings were read without error;
		// otherwise it is left unchanged.
		bool areThereAnyReportBooks = AreThereAnyReportBooks();
		if (areThereAnyReportBooks)
		{
			WriteDescription(Strings.LABEL_SELECT_REPORT_BOOK_DESCRIPTION, true);
		}

		string currentReportGuid = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector.CurrentReportGUID;

		// hiddenHasCurrentReport is set to 1 when the connector has a current report GUID, and to
		// 0 when that GUID is null or empty.
		if (string.IsNullOrEmpty(currentReportGuid))
		{
			hiddenHasCurrentReport.Value = "0";
		}
		else
		{
			hiddenHasCurrentReport.Value = "1";
		}
	}

	/// <summary>
	/// Returns false, if reading the report book settings failed.
	/// </summary>
	private bool AreThereAnyReportBooks()
	{
		// This checks only the session's error flag for reading the report book settings, not
		// whether any book exists.
		if (TORVODEXSessionVariables.Instance.GetReportBookSettingsError)
		{
			return false;
		}

		return true;
	}

	/// <summary>
	/// Set values of all hidden controls to initial value.
	/// </summary>
	private void SetInitialValues()
	{
		hiddenRadioButton.Value = string.Empty;
		hiddenSelectedReportBook.Value = string.Empty;
		hiddenInitialized.Value = string.Empty;
	}

	public bool ValidateAndSaveData()
	{
		try
		{
			Log.WriteDebug(c_sLogMsgValidateData);

			string selectedOption = hiddenRadioButton.Value;
			// An empty selection shows a red message and fails without touching session state or
			// raising the event.
			if (string.IsNullOrEmpty(selectedOption))
			{
				// No radio button is selected
				WriteDescription(Strings.LABEL_BOOK_PRINT_WIZARD_NO_CHECKED_RADIO_BUTTON, false);
				return false;
			}


			// Current report is selected.
			if (string.Compare("0", selectedOption) == 0)
			{
				// Value 0 stores the current-report choice and succeeds at once; no event is
				// raised on this path.
				TORVODEXSessionVariables.Instance.BookPrintWizardUseCurrentReport = true;
				return true;
			}

			// Choose a predefined report book
			if (string.Compare("1", selectedOption) == 0)
			{
				// The flag is cleared before the book check, so even a failing book choice leaves
				// the current-report option off.
				TORVODEXSessionVariables.Instance.BookPrintWizardUseCurrentReport = false;

				// Check, if a report book is selected.
				string selectedReportBook = hiddenSelectedReportBook.Value;
				if (string.IsNullOrEmpty(selectedReportBook))
				{
					NotifyNoneSelectedReportBook();
					return false;
				}
				else
				{
					NotifySelectedReportBook(selectedReportBook);

					return true;
				}
			}

			// Any value other than 0 or 1 fails without a message.
			return false;
		}
		catch (Exception ex)
		{
			Log.WriteDebug(ex);
			// Exceptions are logged and reported as invalid data.
			return false;
		}
	}
	
	public bool ValidateData()
	{
		Log.WriteDebug(c_sLogMsgValidateData);

		string selectedOption = hiddenRadioButton.Value;
		if (string.IsNullOrEmpty(selectedOption))
		{
			// If none radio button is selected, data are not valid
			return false;
		}

		// Choose a predefined report book
		if (string.Compare("1", selectedOption) == 0)
		{
			string selectedReportBook = hiddenSelectedReportBook.Value;
			if (string.IsNullOrEmpty(selectedReportBook))
			{
				// If none report book is selected, data are not valid
				return false;
			}
		}

		return true;
	}

	public void ShowErrorMessage(string errorMessage)
	{
		// Lets the host show an error in red in the description label; the message is logged
		// first.
		Log.WriteDebug(string.Format(c_sLogMsgWriteErrorMessage, errorMessage));
		
		WriteDescription(errorMessage, false);
	}

	private void NotifyNoneSelectedReportBook()
	{
		Log.WriteDebug(c_sLogMsgNoSelectedReportBook);
		// The stored GUID is cleared so that no book from an earlier choice stays in session.
		TORVODEXSessionVariables.Instance.BookPrintWizardSelectedReportBookGuid = string.Empty;

		WriteDescription(Strings.LABEL_BOOK_PRINT_WIZARD_NO_SELECTED_REPORT_BOOK, false);

		CheckStatus(false);
	}

	private void NotifySelectedReportBook(string reportBookGuid)
	{
		Log.WriteDebug(String.Format(c_sLogMsgSelectedReportBook, reportBookGuid));
		TORVODEXSessionVariables.Instance.BookPrintWizardSelectedReportBookGuid = reportBookGuid;

		WriteDescription(Strings.LABEL_SELECT_REPORT_BOOK_DESCRIPTION, true);

		CheckStatus(true);
	}

	private void WriteDescription(string message, bool useDefaultForeColor)
	{
		// The label text is replaced in both cases; black marks normal text and red marks an
		// error.
		lblDescription.Text = message;

		if (useDefaultForeColor)
		{
			lblDescription.ForeColor = System.Drawing.Color.Black;
		}
		else
		{
			lblDescription.ForeColor = System.Drawing.Color.Red;
		}
	}

	/// <param name="isValid">Valid data for book printing, and thus update the NEXT button properly.</param>
	private void CheckStatus(bool isValid)
	{
		Log.WriteDebug(c_sLogMsgCheckStatus);

		// Wraps the flag in ValidDataEventArgs and raises HasValidData; the two report book
		// notifications are its only callers.
		ValidDataEventArgs e = new ValidDataEventArgs();
		e.DataIsValid = isValid;

		OnHasValidData(e);
	}

}

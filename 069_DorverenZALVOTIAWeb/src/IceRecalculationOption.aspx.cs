/*
 * Code-behind for the ICE options page, which serves two modes chosen by the operation request
 * parameter: recalculate and extract. Page_Load puts localized texts on four pop-ups and on every
 * label, and fills string fields with the submit caption and validation messages. Only the browser
 * title, the panel title and the submit caption differ between the two modes. The second copies of
 * the code, description, cube, document, graphic and worksheet labels take their texts from the
 * first set rather than from resources.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

using LansaRio.Common.Util.Logging;
using Dorveren.ZALVOTIA.Web.Controls;
using Dorveren.ZALVOTIA.Web.Utils;

namespace Dorveren.ZALVOTIA.Web {
    public class IceRecalculationOption : PageBase {

        #region Fields

        /// <summary>
        /// Localized strings kept for the page's markup. They are null until Page_Load sets them,
        /// and the submit caption depends on the mode.
        /// </summary>
        protected String _labelSubmitButton;
        protected String _messageUsernameRequired;
        protected String _messageNoFormatSelected;
        protected String _messagePromptValueRequired;
        protected String _messagePrimarySheetOutputFormatRequired;
        protected String _messageDrillPathOutputFormatRequired;

        /// <summary>
        /// DownloadPopUp and ConfirmPopUp are both ConfirmPopUp controls with different texts:
        /// extract-success with download and cancel buttons, and recalculate-success with a close
        /// button. Both are set up in either mode.
        /// </summary>
        protected LoadingPopUp LoadingPopUp;
        protected ValidationPopUp ValidationPopUp;
        protected ConfirmPopUp DownloadPopUp;
        protected ConfirmPopUp ConfirmPopUp;
        /// <summary>
        /// The fields whose names end in 2 repeat the captions of the matching first-group labels
        /// and get no resource lookup of their own.
        /// </summary>
        protected Label iLabelHelp;
        protected Label iTitlePanel;
        protected Label iTitleOutputFormat;
        protected Label iLabelFormat;
        protected Label iLabelPDF;
        protected Label iLabelHTML;
        protected Label iLabelOffice;
        protected Label iTitlePromptValue;
        protected Label iLabelCode;
        protected Label iLabelDescription;
        protected Label iLabelFilterFrom;
        protected Label iLabelFilterTo;
        protected Label iTitleExtractType;
        protected Label iLabelPrimarySheet;
        protected Label iLabelDrillPath;
        protected Label iTitlePrimarySheet;
        protected Label iLabelWorksheet;
        protected Label iLabelDocument;
        protected Label iLabelCube;
        protected Label iLabelGraphic;
        protected Label iTitleDrillPath;
        protected Label iLabelCode2;
        protected Label iLabelDescription2;
        protected Label iLabelTimeTaken;
        protected Label iLabelModifiedBy;
        protected Label iTitleTreeNode;
        protected Label iLabelWorksheet2;
        protected Label iLabelDocument2;
        protected Label iLabelCube2;
        protected Label iLabelGraphic2;
        protected Label iLabelContentTable;

        #endregion

        #region Events

        /// <summary>
        /// operation is compared with recalculate ignoring case, so RECALCULATE also counts. Any
        /// other value, or a missing parameter, selects the extract texts, because String.Compare
        /// ranks null below any string.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e) {
            // Get request parameters
            String operation = Request["operation"];

            // Init pop window
            Boolean isRecalculate = String.Compare(operation, "recalculate", true) == 0;
            // The pop-up texts come from each pop-up type's own resources and are the same in both
            // modes.
            LoadingPopUp.Title = WebUtils.GetLocalisedValue(typeof(LoadingPopUp), "Title.Dialog");
            LoadingPopUp.Message = WebUtils.GetLocalisedValue(typeof(LoadingPopUp), "Message.Text");
            ValidationPopUp.Title = WebUtils.GetLocalisedValue(typeof(ValidationPopUp), "Title.Dialog");
            ValidationPopUp.SubmitLabel = WebUtils.GetLocalisedValue(typeof(ValidationPopUp), "Label.SubmitButton");
            ValidationPopUp.ResetLabel = WebUtils.GetLocalisedValue(typeof(ValidationPopUp), "Label.ResetButton");
            // DownloadPopUp reads ConfirmPopUp's resources because it is a ConfirmPopUp too; only
            // its message and button keys differ.
            DownloadPopUp.Title = WebUtils.GetLocalisedValue(typeof(ConfirmPopUp), "Title.Dialog");
            DownloadPopUp.Message = WebUtils.GetLocalisedValue(typeof(ConfirmPopUp), "Message.ExtractSuccess");
            DownloadPopUp.ConfirmLabel = WebUtils.GetLocalisedValue(typeof(ConfirmPopUp), "Label.DownloadButton");
            DownloadPopUp.CancelLabel = WebUtils.GetLocalisedValue(typeof(ConfirmPopUp), "Label.CancelButton");
            ConfirmPopUp.Title = WebUtils.GetLocalisedValue(typeof(ConfirmPopUp), "Title.Dialog");
            ConfirmPopUp.Message = WebUtils.GetLocalisedValue(typeof(ConfirmPopUp), "Message.RecalculateSuccess");
            ConfirmPopUp.ConfirmLabel = WebUtils.GetLocalisedValue(typeof(ConfirmPopUp), "Label.CloseButton");

            // Init labels
            this.Page.Title = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), isRecalculate ? "Title.Bowser.Recalculate" : "Title.Bowser.Extract");
            // Only Title.Bowser, Title.Panel and Label.SubmitButton have mode-specific keys:
            // .Recalculate or .Extract for the titles, .OK or .Extract for the button. Every other
            // key below is the same in both modes.
            iTitleDrillPath.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Title.DrillPath");
            iTitleExtractType.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Title.ExtractType");
            iTitleOutputFormat.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Title.OutputFormat");
            iTitlePanel.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), isRecalculate ? "Title.Panel.Recalculate" : "Title.Panel.Extract");
            iTitlePrimarySheet.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Title.PrimarySheet");
            iTitlePromptValue.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Title.PromptValue");
            iTitleTreeNode.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Title.TreeNode");
            iLabelCode.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.Code");
            iLabelContentTable.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.ContentTable");
            iLabelCube.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.Cube");
            iLabelDescription.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.Description");
            iLabelDocument.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.Document");
            iLabelDrillPath.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.DrillPath");
            iLabelFilterFrom.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.FilterFrom");
            iLabelFilterTo.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.FilterTo");
            iLabelFormat.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.Format");
            iLabelGraphic.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.Graphic");
            iLabelHTML.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.HTML");
            iLabelModifiedBy.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.ModifiedBy");
            iLabelOffice.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.Office");
            iLabelPDF.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.PDF");
            iLabelPrimarySheet.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.PrimarySheet");
            iLabelTimeTaken.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.TimeTaken");
            iLabelWorksheet.Text = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Label.Worksheet");
            // These copies must come after the first set is loaded, or they would copy whatever
            // text the controls held before. As placed, the text of Label.Code appears in both
            // iLabelCode and iLabelCode2.
            iLabelCode2.Text = iLabelCode.Text;
            iLabelCube2.Text = iLabelCube.Text;
            iLabelDescription2.Text = iLabelDescription.Text;
            iLabelDocument2.Text = iLabelDocument.Text;
            iLabelGraphic2.Text = iLabelGraphic.Text;
            iLabelWorksheet2.Text = iLabelWorksheet.Text;
            // As on the publication page, the help label uses ReportFileSelector's resources.
            iLabelHelp.Text = WebUtils.GetLocalisedValue(typeof(ReportFileSelector), "Label.Help");
            // With operation=recalculate the button reads Label.SubmitButton.OK, and with anything
            // else it reads Label.SubmitButton.Extract.
            _labelSubmitButton = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), isRecalculate ? "Label.SubmitButton.OK" : "Label.SubmitButton.Extract");
            // The messages below only fill protected fields, and nothing in this class reads them
            // after Page_Load.
            _messageUsernameRequired = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Message.UsernameRequired");
            _messageNoFormatSelected = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Message.NoFormatSelected");
            _messagePromptValueRequired = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Message.PromptValueRequired");
            _messagePrimarySheetOutputFormatRequired = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Message.PrimarySheetOutputFormatRequired");
            // This is the last text set, so every field and label has its localized value once
            // Page_Load returns.
            _messageDrillPathOutputFormatRequired = WebUtils.GetLocalisedValue(typeof(IceRecalculationOption), "Message.DrillPathOutputFormatRequired");
        }

        #endregion
    }
}

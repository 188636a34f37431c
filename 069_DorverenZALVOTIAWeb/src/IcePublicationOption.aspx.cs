/*
 * Code-behind for the ICE publication options page. On each load it puts localized texts on the
 * loading and confirmation pop-ups, the browser title and the panel labels. It also loads the
 * version labels, the recalculate button caption and the required-field messages into string
 * fields. The class reads no request data and does no processing beyond setting texts.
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
    public class IcePublicationOption : PageBase {

        #region Fields

        /// <summary>
        /// These strings are set only in Page_Load and are given to no control here. Being
        /// protected lets the page's markup read them, and they are null until Page_Load runs.
        /// </summary>
        protected String _labelMajorVersion;
        protected String _labelMinorVersion;
        protected String _labelRecalculateButton;
        protected String _messageFileLocationRequired;
        protected String _messageFileNameRequired;

        /// <summary>
        /// ASP.NET assigns these fields from the markup's server controls with matching IDs. A
        /// renamed ID leaves its field null, and Page_Load then fails with a
        /// NullReferenceException.
        /// </summary>
        protected LoadingPopUp LoadingPopUp;
        protected ConfirmPopUp ConfirmPopUp;
        protected Label iLabelHelp;
        protected Label iTitlePanel;
        protected Label iTitleResultCopy;
        protected Label iLabelFileLocation;
        protected Label iLabelFileName;
        protected Label iLabelVersion;

        #endregion

        #region Events

        /// <summary>
        /// Runs on every request, postbacks included, and sets every text again each time.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e) {
            LoadingPopUp.Title = WebUtils.GetLocalisedValue(typeof(LoadingPopUp), "Title.Dialog");
            LoadingPopUp.Message = WebUtils.GetLocalisedValue(typeof(LoadingPopUp), "Message.Text");
            ConfirmPopUp.Title = WebUtils.GetLocalisedValue(typeof(ConfirmPopUp), "Title.Dialog");
            // The confirmation pop-up reuses ConfirmPopUp's RecalculateSuccess message and Close
            // label.
            ConfirmPopUp.Message = WebUtils.GetLocalisedValue(typeof(ConfirmPopUp), "Message.RecalculateSuccess");
            ConfirmPopUp.ConfirmLabel = WebUtils.GetLocalisedValue(typeof(ConfirmPopUp), "Label.CloseButton");
            this.Page.Title = WebUtils.GetLocalisedValue(typeof(IcePublicationOption), "Title.Bowser");
            iTitlePanel.Text = WebUtils.GetLocalisedValue(typeof(IcePublicationOption), "Title.Panel");
            iTitleResultCopy.Text = WebUtils.GetLocalisedValue(typeof(IcePublicationOption), "Title.ResultCopy");
            iLabelFileLocation.Text = WebUtils.GetLocalisedValue(typeof(IcePublicationOption), "Label.FileLocation");
            iLabelFileName.Text = WebUtils.GetLocalisedValue(typeof(IcePublicationOption), "Label.FileName");
            iLabelVersion.Text = WebUtils.GetLocalisedValue(typeof(IcePublicationOption), "Label.Version");
            // The help label text comes from ReportFileSelector's resources, not from this page's
            // resources.
            iLabelHelp.Text = WebUtils.GetLocalisedValue(typeof(ReportFileSelector), "Label.Help");
            _labelMajorVersion = WebUtils.GetLocalisedValue(typeof(IcePublicationOption), "Label.MajorVersion");
            _labelMinorVersion = WebUtils.GetLocalisedValue(typeof(IcePublicationOption), "Label.MinorVersion");
            _labelRecalculateButton = WebUtils.GetLocalisedValue(typeof(IcePublicationOption), "Label.RecalculateButton");
            _messageFileLocationRequired = WebUtils.GetLocalisedValue(typeof(IcePublicationOption), "Message.FileLocationRequired");
            _messageFileNameRequired = WebUtils.GetLocalisedValue(typeof(IcePublicationOption), "Message.FileNameRequired");
        }

        #endregion
    }
}

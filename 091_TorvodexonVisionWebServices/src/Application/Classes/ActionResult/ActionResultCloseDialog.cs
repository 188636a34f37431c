/*
 * Reads a close-dialog action result from its CloseDialog child element and turns it into a
 * response string of the form CloseDialog?<ok>&<token>; LoadFrom must run before GetResponse,
 * since the response uses the flag and token it loads.
 */
using System.Text;
using System.Web.UI;
using Torvodex.onVision.WebServices.Application.Classes.Document;

namespace Torvodex.onVision.WebServices.Application.Classes.ActionResult
{
	internal class ActionResultCloseDialog : ActionResultAction
	{
		private static readonly string ELEM_CLOSE_DIALOG = "CloseDialog";
		private static readonly string ELEM_DIALOG_OK =	"dialogOk";

		private bool m_dialogOk;

		public bool DialogOk
		{
			get{ return m_dialogOk; }
		}

		#region "overridden methods from base-classes"

		internal override void LoadFrom(Element parentElement)
		{
			Element childElem = GetChildElement( parentElement, ELEM_CLOSE_DIALOG );
			base.LoadFrom( childElem );
			m_dialogOk	= childElem.GetValue( ELEM_DIALOG_OK ).GetBoolean();
		}

		/// <summary>
		/// The connector, page, button name and range are ignored; with dialogOk true the result
		/// reads CloseDialog?True&amp; followed by the token text.
		/// </summary>
		internal override string GetResponse(TORVODEXConnector connector, System.Web.UI.Page webPage, string ButtonName,string range)
		{
			StringBuilder url = new StringBuilder();
			url.Append("CloseDialog?");
			url.Append(m_dialogOk.ToString());
			url.Append("&");
			url.Append(_token.ToString());

			return url.ToString();
		}

		#endregion
	}
}

using System.Web.UI;
using System.Xml;
using Torvodex.onVision.WebServices.Application.Classes.Document;

namespace Torvodex.onVision.WebServices.Application.Classes.ActionResult
{
	/// <summary>
	/// The result of an action the engine executed for a button: what the page answers to the browser.
	/// </summary>
	internal abstract class ActionResult
	{
		internal abstract string GetResponse(TORVODEXConnector connector, Page webPage, string ButtonName, string range);
	}

	/// <summary>
	/// An action result read from the engine's result document; every action carries the token the
	/// browser sends back when the dialog finishes.
	/// </summary>
	internal abstract class ActionResultAction : ActionResult
	{
		private static readonly string ELEM_TOKEN = "token";

		protected string _token = string.Empty;

		internal virtual void LoadFrom(Element parentElement)
		{
			_token = parentElement.GetValue(ELEM_TOKEN).GetString();
		}

		protected static Element GetChildElement(Element parentElement, string name)
		{
			return parentElement.GetElement(name);
		}
	}

	/// <summary>
	/// Makes the action result of an engine result document: the kind is the name of its child element.
	/// </summary>
	internal class ActionResultFactory
	{
		internal ActionResult createActionResult(string actionExecutionResult)
		{
			var document = new XmlDocument();
			document.XmlResolver = null;
			document.LoadXml(actionExecutionResult);
			var root = new Element(null);
			root.LoadFromXml(document.DocumentElement);

			ActionResultAction result;
			if (!root.GetElement("CloseDialog").IsEmpty)
				result = new ActionResultCloseDialog();
			else if (!root.GetElement("ExportReport").IsEmpty)
				result = new ActionResultExportReport();
			else
				throw new DocumentException("Unknown action result");
			result.LoadFrom(root);
			return result;
		}
	}
}

/*
 * Bundles what web rendering passes around: the workbook, worksheet, node ID, page layout, the
 * style, HTML and type-conversion helpers, and a tab count. It also holds one shared resource
 * manager for the Agora.Athena.Langs.Langs resources in the AthenaWebRender assembly.
 */
#region using directives

using System.Resources;

#endregion

namespace Agora.Athena.Render.Web
{
	/// <summary>
	/// Summary description for AthenaWebRenderHelper.
	/// </summary>
	public class AthenaWebRenderHelper
	{
		#region Constructor
		
		/// <summary>
		/// Stores each argument as given without checks, and every field stays public, so callers
		/// can replace any of them later.
		/// </summary>
		public AthenaWebRenderHelper(
			Agora.Athena.Datasources.AthenaWorkbook Book,
			Agora.Athena.Datasources.AthenaWorksheet Sheet,
			string NodeID, 
			AthenaPage NewPage,
			StylesheetHelper NewStyler,
			HTMLHelper NewHTMLer,
			AthenaTypesToHTML NewTyper,
			int NewTabs)
		{
			CurrentWB = Book;
			CurrentWS = Sheet;
			CurrentNodeID = NodeID;
			Page = NewPage;
			Styler = NewStyler;
			HTMLer = NewHTMLer;
			Typer = NewTyper;
			Tabs = NewTabs;
		}
		
		#endregion Constructor

		#region Member Variables
		
		// Objects through round
		public Agora.Athena.Datasources.AthenaWorkbook CurrentWB;
		public Agora.Athena.Datasources.AthenaWorksheet CurrentWS;
		public string CurrentNodeID;
		public AthenaPage Page;
		public StylesheetHelper Styler;
		public HTMLHelper HTMLer;
		public AthenaTypesToHTML Typer;
		public int Tabs;

		// Resource Manager;
		public static ResourceManager ResourceManager = new ResourceManager("Agora.Athena.Langs.Langs",typeof(AthenaWebRender).Assembly);

		#endregion Member Variables
	}
}

using System;
using System.Collections.Specialized;
using System.IO;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Text;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.DrillThrough;
using Xceed.FileSystem;

namespace Agora.ReportDesk.Documents.Executive
{
	public partial class ReportDeskExecutiveDocument : ReportDeskBaseDocument, ReportDeskSettingsHandler
	{
		public override string GetPortalHtml( NameValueCollection queryString, string imagePath, string sessionID, ReportDeskUser user, int selectedPageColumn, int selectedPageRow, bool returnBaseHTML  )
		{
			string stringValue = "";
			int valueInt = 0;
			ExecSubNodeType execNodeType = ExecSubNodeType.Archive;
			string code = "";

			bool displayPageNavigator = false;

			bool displayHeaders = true;
			bool displayFooters = true;

			bool imagesVisible = true;

			bool multiPageData = false;

			int iX = selectedPageRow;
			int iY = selectedPageColumn;

			int refreshInterval = 0;

			ReportDeskNode node = null;
			ReportDeskBlob blob;
			ReportDeskAttribute nodeHeader;

			if ( ( stringValue = queryString.Get( "DisplayNodeID" ) ) != null )
			{
				node = ReportDeskData.GetNode( int.Parse( stringValue ), CATEGORY, user, ReportDeskSecurity.SecurityModes.Read );
			}
			else
			{
				// if the URL request is being forwarded from a Network View, we will come into this section

				// ensure that there is an Relative Mount Point
				if ( ( stringValue = queryString.Get( "RMP" ) ) != null )
					valueInt = int.Parse( stringValue );
				else
					return getErrorPage( "No Relative Mount Point Found." );

				// ensure that there is an element code
				if ( ( stringValue = queryString.Get( "Code" ) ) != null )
					code = stringValue;
				else
					return getErrorPage( "No Code Found." );

				// ensure that there is an element subnode-type which represents the element type
				if ( ( stringValue = queryString.Get( "ExecNodeType" ) ) != null )
					execNodeType = (ExecSubNodeType)short.Parse( stringValue );
				else
					return getErrorPage( "No Vision Executive Node Type Value Found." );

				// These subnode types are containers that have no page of their own, so they get
				// an instruction page instead of content. Every other type falls through to the
				// node lookup.
				switch ( execNodeType )
				{
					case ExecSubNodeType.WorkbookFile:
						return getErrorPage( "Published Vision Executive Workbook" );

					case ExecSubNodeType.Archives:
						return getErrorPage( "Select One Of The Archives Listed Below To Display Published Data" );

					case ExecSubNodeType.Current:
						return getErrorPage( "This Shouldnt Really Happen As It Is Not Supported" );

					case ExecSubNodeType.NamedRanges:
						return getErrorPage( "Select A Named Range Listed Below To Display Published Worksheet Data" );

					case ExecSubNodeType.Archive:
						return getErrorPage( "Select A Sheet Listed Below To Display Published Sheet Data" );
				}

				// we have all the information that is required to check that a matching node in the database
				node = ReportDeskData.FindNode( Category, 
					new string[] { "Code", "NodeSubType", "Link2ID", "Other", "Other2" }, 
					new string[] { "=", "=", "=", ">=", ">=" }, 
					new string[] {   "N'" + code.Replace( "'", "''" ) + "'", ""+(int)execNodeType, ""+valueInt, "0", "0" }, 
					user, ReportDeskSecurity.SecurityModes.Read );
			}

			// if no BlobID is there and this is a Workbook or Current or Archive then
			// Other (Excel PrintArea Rows) != 0 and Other2 (Excel PrintArea Columns) != 0 otherwise throw error

			if ( ( node.BlobID == 0 ) && ( node.Other == 0 || node.Other2 == 0 ) )
				return getErrorPage( "Nothing To Display In Portal" );

			// now we need to check if we have special option
			// show/hide page header/footer and url/images

			// check if we auto refresh the page
			if ( ( stringValue = queryString.Get( "AutoRefresh" ) ) != null )
				displayPageNavigator = bool.Parse( stringValue );

			// Auto-refresh is turned on only when a RefreshInterval is also supplied. Without it
			// the flag is cleared and no Refresh meta tag is written.
			if ( displayPageNavigator )
			{
				// get the auto refresh interval
				if ( ( stringValue = queryString.Get( "RefreshInterval" ) ) != null )
					refreshInterval = int.Parse( stringValue );
				else
					displayPageNavigator = false;
			}

			// check if we display the footer
			if ( ( stringValue = queryString.Get( "ShowFooters" ) ) != null )
				displayFooters = bool.Parse( stringValue );

			// check if we display the header
			if ( ( stringValue = queryString.Get( "ShowHeaders" ) ) != null )
				displayHeaders = bool.Parse( stringValue );

			// check if we display the images
			if ( ( stringValue = queryString.Get( "AllowImages" ) ) != null )
				imagesVisible = bool.Parse( stringValue );

			// finished with queryString tests
			HtmlHelper HtmlBuilder = new HtmlHelper();

			// begin base html
			if ( returnBaseHTML )
			{
				HtmlBuilder.startPage();
				HtmlBuilder.startHead();

				// check if we are doing an auto refresh - if so add a meta to the head element
				if ( displayPageNavigator )
					HtmlBuilder.addMetaData("HTTP-EQUIV=\"Refresh\" CONTENT=\"" + refreshInterval + "\"");
				
				// The charset is declared because all blob content is decoded as UTF-8 before it
				// is emitted.
				HtmlBuilder.addMetaData("http-equiv=\"Content-Type\" content=\"text/html; charset=UTF-8\"");
				
				HtmlBuilder.endHead();
				HtmlBuilder.startBody( 0, 0, 0, 0 );
			}

			// check if we are to display headers
			if ( displayHeaders )
			{
				try
				{
					nodeHeader = ReportDeskData.GetAttribute( node, "Sheet Header", user );
					// Header markup is stored as a UTF-8 blob whose ID is held in the "Sheet
					// Header" attribute. Any failure, such as a missing attribute or blob, leaves
					// the header out and is not treated as an error.
					HtmlBuilder.add( System.Text.Encoding.UTF8.GetString( ReportDeskData.GetBlob( (int)(decimal)nodeHeader.Value, CATEGORY, user ).GetBinaryData( "BLOB_SECURITY_PASSWORD_PLACEHOLDER" ) ).Replace( "[USER_SESSION_INDEX]" , "Images\\SessionBased\\" + sessionID + "\\" ) );
				}
				catch ( Exception ) { }
			}

			// Go forth and get the data
			// The order of priority for obtaining data is
			// ==========================================
			// 1) DIRECT from an attached BLOB
			// 2) ATTRIBUTE from an attached standard number attribute
			// 3) ATTRIBUTE from an attached standard number attribute of the matching page-x-x;

			// now try as well
			try
			{ 
				// A node with its own blob is a single page. A node without one is a multi-page
				// print area whose pages are stored as "Page (row,col)" attributes.
				if ( node.BlobID > 0 )
					blob = ReportDeskData.GetBlob( node.BlobID, node.Category, user );
				else
				{
					// Clamp the requested page to the print area so an out-of-range PageRow or
					// PageColumn shows the last page instead of failing. A request for (9,9) on a
					// 3x4 area becomes (3,4). Values below 1 are not raised, and the attribute
					// lookup then finds nothing.
					if ( node.Other < iX ) iX = node.Other;
					if ( node.Other2 < iY ) iY = node.Other2;
					multiPageData = true;
					// The page attribute holds the blob ID of that page's HTML. A zero or negative
					// ID is turned into an exception so the catch below returns the "Nothing To
					// Display" page.
					nodeHeader = ReportDeskData.GetAttribute( node, "Page ("+iX+","+iY+")", user );
					// The attribute value is stored as a decimal, so it has to be unboxed as
					// decimal before it is converted to int. A direct int cast of the boxed value
					// would throw.
					if ( (int)(decimal)nodeHeader.Value > 0)
						blob = ReportDeskData.GetBlob( (int)(decimal)nodeHeader.Value, CATEGORY, user );
					else
						throw new Exception();
				}
			}
			catch ( Exception ) { return getErrorPage( "Nothing To Display In Portal" ); }

			// then we need to check the number of pages we are dealing with
			if ( multiPageData )
			{
				// construct our basic URL
				string baseURL = "";
				// also construct our multipage scroll bar
				bool UL, L, UR, DL, R, DR;

				// Page coordinates are 1-based: iX is the page row, bounded by Other (print-area
				// rows), and iY is the page column, bounded by Other2 (print-area columns). For a
				// 3x4 area viewed at (2,1), the up, down and right arrows are drawn but not the
				// left ones.
				UL = (iX > 1);
				L = (iY > 1);
				UR = (iY < node.Other2);

				DL = (iX < node.Other);
				R = (iY < node.Other2);
				DR = (iY < node.Other2);

				// build a new query string is broken up because our page row and col will be different each nav. icon
				string queryStringURLBuild = "";

				// Copy every query parameter except PageRow and PageColumn. Each arrow link then
				// adds its own page coordinates, and the URL never carries two conflicting values.
				for ( int queryStringCount = 0 ; queryStringCount < queryString.Count ; queryStringCount++ )
				{
					if ( queryString.GetKey( queryStringCount ) != "PageRow" && queryString.GetKey( queryStringCount ) != "PageColumn" )
					{
						if ( queryStringURLBuild != "" ) queryStringURLBuild += "&";
						// Keys and values are escaped because they are put straight into href
						// attributes and into the inline script. A null key or value becomes an
						// empty string.
						queryStringURLBuild += Uri.EscapeDataString( queryString.GetKey( queryStringCount ) ?? "" ) + "=" + Uri.EscapeDataString( queryString[queryStringCount] ?? "" );
					}
				}

				HtmlBuilder.startTable( 0, 0, 0, "center", "top" );

				// run the conditions for the print area scroll bar
				if ( UL )
				{
					HtmlBuilder.startTableRow( "20px" );
					if ( L )
					{
						baseURL = "Data.aspx?"+queryStringURLBuild+"&PageRow="+(iX-1)+"&PageColumn="+(iY-1);
						HtmlBuilder.startTableData( true, "20px" );
						// Inside the portal frameset the page loads into the data panel and the
						// normal navigation is cancelled. Without the frameset the plain href is
						// followed.
						HtmlBuilder.startLink( baseURL, "", "if (top.neFrameset) {top.neFrameset.loadToDataPanel('"+baseURL+"', false, false);return false;}" );
						HtmlBuilder.addImage( "Images/Navigation/UpLeft.gif", "20px", "20px", "Page ("+(iX-1)+","+(iY-1)+") of ("+node.Other+","+node.Other2+")" );
						HtmlBuilder.endLink();
						HtmlBuilder.endTableData();
					}
					baseURL = "Data.aspx?"+queryStringURLBuild+"&PageRow="+(iX-1)+"&PageColumn="+(iY);
					HtmlBuilder.startTableData( "center", "center" );
					HtmlBuilder.startLink( baseURL, "", "if (top.neFrameset) {top.neFrameset.loadToDataPanel('"+baseURL+"', false, false);return false;}" );
					HtmlBuilder.addImage( "Images/Navigation/Up.gif", "20px", "20px", "Page ("+(iX-1)+","+(iY)+") of ("+node.Other+","+node.Other2+")" );
					HtmlBuilder.endLink();
					HtmlBuilder.endTableData();
					if ( UR )
					{
						baseURL = "Data.aspx?"+queryStringURLBuild+"&PageRow="+(iX-1)+"&PageColumn="+(iY+1);
						HtmlBuilder.startTableData( true, "20px" );
						HtmlBuilder.startLink( baseURL, "", "if (top.neFrameset) {top.neFrameset.loadToDataPanel('"+baseURL+"', false, false);return false;}" );
						HtmlBuilder.addImage( "Images/Navigation/UpRight.gif", "20px", "20px", "Page ("+(iX-1)+","+(iY+1)+") of ("+node.Other+","+node.Other2+")" );
						HtmlBuilder.endLink();
						HtmlBuilder.endTableData();
					}
					HtmlBuilder.endTableRow();
				}
				HtmlBuilder.startTableRow();
				if ( L )
				{
					baseURL = "Data.aspx?"+queryStringURLBuild+"&PageRow="+(iX)+"&PageColumn="+(iY-1);
					HtmlBuilder.startTableData( true, "20px" );
					HtmlBuilder.startLink( baseURL, "", "if (top.neFrameset) {top.neFrameset.loadToDataPanel('"+baseURL+"', false, false);return false;}" );
					HtmlBuilder.addImage( "Images/Navigation/Left.gif", "20px", "20px", "Page ("+(iX)+","+(iY-1)+") of ("+node.Other+","+node.Other2+")" );
					HtmlBuilder.endLink();
					HtmlBuilder.endTableData();
				}
				HtmlBuilder.startTableData();
				// The session placeholder is replaced with a path relative to the images folder.
				// The header and footer use a path that includes the Images prefix, so their
				// markup is relative to a different base.
				HtmlBuilder.add( System.Text.Encoding.UTF8.GetString( blob.GetBinaryData( "BLOB_SECURITY_PASSWORD_PLACEHOLDER" ) ).Replace( "[USER_SESSION_INDEX]" , "SessionBased\\" + sessionID ) );
				HtmlBuilder.endTableData();
				if ( R )
				{
					baseURL = "Data.aspx?"+queryStringURLBuild+"&PageRow="+(iX)+"&PageColumn="+(iY+1);
					HtmlBuilder.startTableData( true, "20px" );
					HtmlBuilder.startLink( baseURL, "", "if (top.neFrameset) {top.neFrameset.loadToDataPanel('"+baseURL+"', false, false);return false;}" );
					HtmlBuilder.addImage( "Images/Navigation/Right.gif", "20px", "20px", "Page ("+(iX)+","+(iY+1)+") of ("+node.Other+","+node.Other2+")" );
					HtmlBuilder.endLink();
					HtmlBuilder.endTableData();
				}
				HtmlBuilder.endTableRow();
				if ( DL )
				{
					HtmlBuilder.startTableRow( "20px" );
					if ( L )
					{
						baseURL = "Data.aspx?"+queryStringURLBuild+"&PageRow="+(iX+1)+"&PageColumn="+(iY-1);
						HtmlBuilder.startTableData( true, "20px" );
						HtmlBuilder.startLink( baseURL, "", "if (top.neFrameset) {top.neFrameset.loadToDataPanel('"+baseURL+"', false, false);return false;}" );
						HtmlBuilder.addImage( "Images/Navigation/DownLeft.gif", "20px", "20px", "Page ("+(iX+1)+","+(iY-1)+") of ("+node.Other+","+node.Other2+")" );
						HtmlBuilder.endLink();
						HtmlBuilder.endTableData();
					}
					baseURL = "Data.aspx?"+queryStringURLBuild+"&PageRow="+(iX+1)+"&PageColumn="+(iY);
					HtmlBuilder.startTableData("center", "center");
					HtmlBuilder.startLink( baseURL, "", "if (top.neFrameset) {top.neFrameset.loadToDataPanel('"+baseURL+"', false, false);return false;}" );
					HtmlBuilder.addImage( "Images/Navigation/Down.gif", "20px", "20px", "Page ("+(iX+1)+","+(iY)+") of ("+node.Other+","+node.Other2+")" );
					HtmlBuilder.endLink();
					HtmlBuilder.endTableData();
					if ( DR )
					{
						baseURL = "Data.aspx?"+queryStringURLBuild+"&PageRow="+(iX+1)+"&PageColumn="+(iY+1);
						HtmlBuilder.startTableData( true, "20px" );
						HtmlBuilder.startLink( baseURL, "", "if (top.neFrameset) {top.neFrameset.loadToDataPanel('"+baseURL+"', false, false);return false;}" );
						HtmlBuilder.addImage( "Images/Navigation/DownRight.gif", "20px", "20px", "Page ("+(iX+1)+","+(iY+1)+") of ("+node.Other+","+node.Other2+")" );
						HtmlBuilder.endLink();
						HtmlBuilder.endTableData();
					}
					HtmlBuilder.endTableRow();
				}
				HtmlBuilder.endTable();
			}
			else
			{
				HtmlBuilder.add( System.Text.Encoding.UTF8.GetString( blob.GetBinaryData( "BLOB_SECURITY_PASSWORD_PLACEHOLDER" ) ).Replace( "[USER_SESSION_INDEX]" , "SessionBased\\" + sessionID ) );
			}

			if ( displayFooters )
			{
				try
				{
					nodeHeader = ReportDeskData.GetAttribute( node, "Sheet Footer", user );
					HtmlBuilder.add( System.Text.Encoding.UTF8.GetString( ReportDeskData.GetBlob( (int)(decimal)nodeHeader.Value, CATEGORY, user ).GetBinaryData( "BLOB_SECURITY_PASSWORD_PLACEHOLDER" ) ).Replace( "[USER_SESSION_INDEX]" , "Images\\SessionBased\\" + sessionID + "\\" ) );
				}
				catch ( Exception ) { }
			}

			// The page is closed before the images are written, but it is only returned after they
			// are on disk. That way the images exist when the browser asks for them.
			if ( returnBaseHTML )
			{
				HtmlBuilder.endBody();
				HtmlBuilder.endPage();
			}

			// if we want images make sure we write them to disk now
			if ( imagesVisible )
			{
				// first process all images in the relationships
				int imageCount = blob.Other;
					
				// blob.Other holds the number of images for this page. The image attributes are
				// numbered from 1 up to that count.
				if ( imageCount > 0 )
				{
					for ( short i = 1 ; i <= imageCount ; i++ )
					{
						try
						{
							// The image attributes are named after the clamped page, so the images
							// belong to the page that was actually rendered, not the one
							// requested.
							nodeHeader = ReportDeskData.GetAttribute( node, "Page ("+iX+","+iY+") Image "+i, user );
							// An image already on disk under this session's path is not written
							// again. A missing file is fetched only when the attribute holds a
							// positive blob ID.
							if ( !File.Exists( imagePath + nodeHeader.Other ) && (int)(decimal)nodeHeader.Value > 0 )
							{
								// This reuses the blob variable, so any later code in this method
								// that reads blob sees the image blob, not the page blob.
								blob = ReportDeskData.GetBlob( (int)(decimal)nodeHeader.Value, CATEGORY, user );
								ReportDeskCommon.WriteDataToFile(blob.GetBinaryData( "BLOB_SECURITY_PASSWORD_PLACEHOLDER" ), imagePath + nodeHeader.Other );
							}
						} catch ( Exception ) { }
					}
				}
				// then get the images for the header and footer.
				try
				{
					// Header and footer images are numbered from 0, unlike page images. A missing
					// count attribute skips this whole step, and a single failing image skips only
					// that image.
					nodeHeader = ReportDeskData.GetAttribute( node, "Header Footer Image Count", user );
					imageCount = (int)(decimal)nodeHeader.Value;
					int imageID = 0;
					for ( int i = 0 ; i < imageCount ; i++ )
					{
						try
						{
							nodeHeader = ReportDeskData.GetAttribute( node, "Header Footer "+i, user );
							imageID = (int)(decimal)nodeHeader.Value;
							blob = ReportDeskData.GetBlob( imageID, CATEGORY, user );
							ReportDeskCommon.WriteDataToFile(blob.GetBinaryData( "BLOB_SECURITY_PASSWORD_PLACEHOLDER" ), imagePath + nodeHeader.Other );
						} catch ( Exception ) { }
					}
				}
				catch ( Exception ) { }
			}

			return HtmlBuilder.ToString();
		}

		public override bool GetSupportsDrillProfiles( ReportDeskNode node, ReportDeskUser user )
		{
			switch ( (ExecSubNodeType)node.NodeSubType )
			{
				case ExecSubNodeType.WorkbookFile:
				case ExecSubNodeType.Sheet:
				case ExecSubNodeType.NamedRange:
					try
					{
						// Drill profiles are treated as supported only if the profile blob can
						// actually be loaded. Any exception means the node is reported as not
						// supported.
						GetDrillProfileBlob( node, user ); 
						return true;
					} 
					catch ( Exception ) { return false; }
			}

			return false;
		}

		public override ReportDeskBlob GetDrillProfileBlob(ReportDeskNode node, ReportDeskUser user)
		{
			// A node that links to another node takes its drill profile from the linked node. That
			// lookup applies View security for the current user.
			if ( node.Link2ID != 0 )
				return base.GetDrillProfileBlob(ReportDeskData.GetNode( node.Link2ID, CATEGORY, user, ReportDeskSecurity.SecurityModes.Read ), user);

			return base.GetDrillProfileBlob(node, user);
		}

		public override bool GetSupportsDrillThough()
		{
			return true;
		}

		public override ReportDeskNodeMetaData GetNodesMetaData(ReportDeskNode node, ReportDeskUser user, int pageDown, int pageAcross)
		{
			// If this is a real node then we should carry on as normal
			if ( node.BlobID > 0 ) { return base.GetNodesMetaData( node, user, pageDown, pageAcross ); }

			// Multi-page print areas keep per-page metadata in "Meta (down,across)" attributes. A
			// missing attribute throws to the caller, because nothing here catches it.
			return ReportDeskNodeMetaData.FromBlob( ReportDeskData.GetBlob( 
				(int)(decimal)ReportDeskData.GetAttribute( node, "Meta ("+pageDown+","+pageAcross+")", user ).Value, 
				Category, user ) );
				
		}

		public override bool GetIsPreviewable(ReportDeskNode node, ReportDeskUser user)
		{
			try
			{ 
				if ( node.BlobID > 0 )
				{
					// if this I a profile or control node then say we can Preview
					if ( node.NodeType > 0 ) return true;
					switch ( (ExecSubNodeType)node.NodeSubType )
					{
						case ExecSubNodeType.Worksheet:
						case ExecSubNodeType.Document:
						case ExecSubNodeType.Cube:
						case ExecSubNodeType.Chart:
						case ExecSubNodeType.NamedRange:
							return true;
					}
				}
                else
                {
                    // A node without a blob can still be previewed if it describes a print area
                    // with at least one row and one column of pages.
                    if (node.Other > 0 && node.Other2 > 0) return true;
                }
				return false;
			}
			catch ( Exception ) { return false; }
		}
	}
}

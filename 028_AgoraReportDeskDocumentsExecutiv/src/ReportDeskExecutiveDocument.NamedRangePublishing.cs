/*
 * Publishes spreadsheet content onto report-desk nodes. PublishNamedRange finds the extracted
 * Spread file for a named range and converts it to HTML with the conversion component. It stores
 * the HTML and any images as blobs linked to the node, either as one attribute per page or as the
 * node's own blob. PublishOutputSheets decides where each requested rendition (worksheet,
 * document, cube) goes: the first onto the sheet node itself, and any later one onto a new child
 * node. Both methods report errors through a ReportDeskResult and wrap caught exceptions instead
 * of rethrowing.
 */
using System;
using System.Drawing;
using System.IO;
using System.Data;
using System.Data.Common;
using System.Text;
using System.Windows.Forms;

using Xceed.FileSystem;
using Xceed.Zip;
using Agora.Common;
using Agora.Athena;
using TXTextControl;

using Agora.Common.Alert;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;

using Agora.ReportDesk.Documents;
using Agora.ReportDesk.Documents.Executive.Publishing;

namespace Agora.ReportDesk.Documents.Executive
{
	#region ReportDeskExecutiveDocument
	
	public partial class ReportDeskExecutiveDocument : ReportDeskBaseDocument, ReportDeskSettingsHandler
	{
		#region Private Methods
		/// <summary>
		/// Converts one named range to HTML and attaches the output to the node, then records the
		/// page grid size on the node and saves it.
		/// </summary>
		private ReportDeskResult PublishNamedRange(ReportDeskNode node, ReportDeskUser user,
				PublishingOptions options, PublishedSheet namedRange, ZipArchive zFile)
		{
			string						sArchiveImageFilename;
			LsSpreadToHTML.LsSpr2HTMLClass htmlConvert;
			int							nTargetPageCount;
			int							nTargetPageColumns;
			short						nCurrentHtmlPageImages;
			byte[]						aHtmlData = null;
			ReportDeskBlob				htmlBlob = null;
			ReportDeskAttribute			htmlAttribute = null;
			string						sCurrentImageFilename = "";
			int							iRow;
			int							iCol;
			short						j;
			short						k;
			
			try
				{
					//	locate the source file of the archive for the named range
				sArchiveImageFilename = options.TempDirectory + @"Archive\AR_" + namedRange.Archive.SID +
						@"\Extract\X" + namedRange.SheetID.Replace(".", "_") + ".ss6";
				// With SheetID "3.2" the file is TempDirectory +
				// Archive\AR_<SID>\Extract\X3_2.ss6. The pieces are joined by plain concatenation,
				// so TempDirectory must already end in a separator.
				if (!File.Exists(sArchiveImageFilename))
					return new ReportDeskResult("Cannot Find File For This Named Range");
					
					//	use the html component to convert this spreadsheet to html
				htmlConvert = new LsSpreadToHTML.LsSpr2HTMLClass();
				// Dots are removed rather than replaced here: SID "1.2", SheetID "3.4" and range 7
				// give "12_34_7".
				htmlConvert.setNodeID(namedRange.Archive.SID.Replace(".", "") + "_" +
						namedRange.SheetID.Replace(".", "") + "_" + namedRange.NamedRangeID);
				// Uses the document's _tempDirectory field, not options.TempDirectory, which only
				// locates the source file.
				htmlConvert.setTempDir(_tempDirectory);
				htmlConvert.setHAlignment((short)1);
				htmlConvert.setVAlignment((short)0);
				htmlConvert.setRowPageBreak(options.RowsUntilPageBreak);
				htmlConvert.setColumnPageBreak(options.ColumnsUntilPageBreak);
				// A true result from the component is taken as failure here, and its ErrorMessage
				// is appended.
				if (htmlConvert.loadSpreadFile(sArchiveImageFilename))
					return new ReportDeskResult("Failed To Load Archived Spread 6.0 File - " + htmlConvert.ErrorMessage);
					
					//	have the parser compute the needed page breaks out
				htmlConvert.buildPageBreaksForNamedRange(namedRange.Description);
				htmlConvert.setShowHeaders(options.ShowColumnHeaders, options.ShowRowHeaders);
				
					//	how many pages does this thing need to be broken down into
				nTargetPageCount = htmlConvert.getRowPageCount();
				// These row and column page counts decide below between the paged and the single
				// rendition.
				nTargetPageColumns = htmlConvert.getColumnPageCount();
				nCurrentHtmlPageImages = 0;
				aHtmlData = null;
				htmlBlob = null;
				htmlAttribute = null;
				sCurrentImageFilename = "";
				
				// With 2 row pages and 3 column pages this loop adds six HTML attributes, "Page
				// (1,1)" through "Page (2,3)". When both counts are 1 or less, the single
				// rendition is attached as the node's own blob instead.
				if (nTargetPageCount > 1 || nTargetPageColumns > 1)
				{	//	we will attach each page of the spreadsheet
						//	as a separate attribute of the node
					for (iRow = 1; iRow <= nTargetPageCount; iRow++)
					{
						for (iCol = 1; iCol <= nTargetPageColumns; iCol++)
						{
							if (htmlConvert.convertSpreadPageToHTML(iRow, iCol))
								return new ReportDeskResult("Failed To Convert Spread Worksheet Page (" + iRow + "," + iCol +
										") Into HTML - " + htmlConvert.ErrorMessage);
							nCurrentHtmlPageImages = htmlConvert.getImageCount();
										
							aHtmlData = System.Text.Encoding.UTF8.GetBytes(htmlConvert.getResultHTMLBuffer());
							// The attribute below takes htmlBlob.BlobID, so it is read only after
							// AddBlob has stored the blob.
							htmlBlob = new ReportDeskBlob(Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, aHtmlData, nCurrentHtmlPageImages);
							ReportDeskData.AddBlob(htmlBlob, user);
							htmlAttribute = new ReportDeskAttribute(node, "Page (" + iRow + "," + iCol + ")", @"Rendered Html Page", "",
									htmlBlob.BlobID);		//	used pkid
							ReportDeskData.AddAttribute(node, htmlAttribute, user);
							
							// Images are indexed from 1 to the page's image count. Each file
							// becomes an uncompressed-file blob, and its attribute name combines
							// the page coordinates and the image index.
							for (j = 1; j <= nCurrentHtmlPageImages; j++)
							{
								sCurrentImageFilename = htmlConvert.getImageFilename(j);
								htmlBlob = ReportDeskData.AddBlob(Category, sCurrentImageFilename, 0, ReportDeskBlob.MediaTypes.UncompressedFile, user);
								htmlAttribute = new ReportDeskAttribute(node, "Page (" + iRow + "," + iCol + ") Image " + j,
										@"Jpeg image for published html worksheet", Path.GetFileName(sCurrentImageFilename),
										htmlBlob.BlobID);		//	used pkid
								ReportDeskData.AddAttribute(node, htmlAttribute, user);
							}
						}
					}
				}
				else
				{	//	build a simple html rendition of the spreadsheet and
						//	just attach it directly to the node for viewing
					if (htmlConvert.convertSpreadNamedRangeToHTML(namedRange.Description))
						return new ReportDeskResult("Failed To Convert Spread Worksheet Named Range Into HTML - " + htmlConvert.ErrorMessage);
					nCurrentHtmlPageImages = htmlConvert.getImageCount();
							
					aHtmlData = System.Text.Encoding.UTF8.GetBytes(htmlConvert.getResultHTMLBuffer());
					htmlBlob = new ReportDeskBlob(Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, aHtmlData, nCurrentHtmlPageImages);
					ReportDeskData.AddBlob(htmlBlob, user);
					// Set only in memory here; the UpdateNode call at the end persists it.
					node.BlobID = htmlBlob.BlobID;
					
					for (k = 1; k <= nCurrentHtmlPageImages; k++)
					{
						sCurrentImageFilename = htmlConvert.getImageFilename(k);
						htmlBlob = ReportDeskData.AddBlob(Category, sCurrentImageFilename, 0, ReportDeskBlob.MediaTypes.UncompressedFile, user);
						// Uses the same "Page (1,1)" prefix as the paged branch, so image
						// attributes follow one naming scheme.
						htmlAttribute = new ReportDeskAttribute(node, "Page (1,1) Image " + k,
								@"Jpeg image for published html worksheet", Path.GetFileName(sCurrentImageFilename),
								htmlBlob.BlobID);		//	used pkid
						ReportDeskData.AddAttribute(node, htmlAttribute, user);
					}
				}
				
					//	set the information on the node for the number
					//	of pages on it
				node.Other = nTargetPageCount;
				// Set in both branches so readers of the node can tell whether to look for
				// per-page attributes.
				node.Other2 = nTargetPageColumns;
				node.Link2ID = _relativeMountPoint;
				ReportDeskData.UpdateNode(node, user);
				
				return new ReportDeskResult();
			}
			catch (System.Exception ex)
				{ return new ReportDeskResult(ex); }
		}
		
		/// <summary>
		/// Publishes each rendition flagged on the sheet, in the fixed order worksheet, document,
		/// cube. The first existing rendition takes the sheet node itself.
		/// </summary>
		private ReportDeskResult PublishOutputSheets(ReportDeskNode node, ReportDeskUser user,
				PublishingOptions options, PublishedSheet sheet, ZipArchive zFile, PublishedArchive archive)
		{
			bool						attachedAtParent;
			ReportDeskResult			result = null;
			ReportDeskNode				itemNode = null;
			
			try
				{
				// Records whether the sheet node already holds a rendition, which sends later
				// renditions onto child nodes.
				attachedAtParent = false;
				result = null;
				
				if (sheet.OutputWorksheet)
				{
					result = PublishWorksheet(node, user, options, sheet, zFile, archive);
					if (!result.Success)
						return result.PrefixError("Failed To Build Document Published Data");
					// Headers and footers are only published alongside the worksheet, and their
					// result is not checked.
					if (options.PublishFooters || options.PublishHeaders)
						PublishHeadersAndFooters(node, user, options, sheet, zFile, VisionExecSheetMedia.Worksheet);
					attachedAtParent = true;
				}
				
				if (sheet.OutputDocument)
				{
					// Document alone goes on the node. With a worksheet, the document goes on a
					// child node titled "Document".
					if (!attachedAtParent)
					{
						result = PublishDocument(node, user, options, sheet, zFile, false);
						attachedAtParent = true;
					}
					else
					{
							//	need to create a child node that will hold this
							//	document version, since the other
							//	renditions are already attached at the sheet level
						itemNode = new ReportDeskNode(CATEGORY, node.NodeID, (short)0, (short)ExecSubNodeType.Document);
						itemNode.Title = "Document";
						// Child code is "<SID>-<SheetID>", linking it back to its archive sheet.
						itemNode.Code = sheet.Archive.SID + "-" + sheet.SheetID;
						itemNode.Link2ID = _relativeMountPoint;
						// A failure to add the child node is swallowed, and publishing still goes
						// ahead against itemNode.
						try
							{ ReportDeskData.AddNode(itemNode, user); }
						catch (System.Exception)
							{}
						result = PublishDocument(itemNode, user, options, sheet, zFile, true);
					}
					// Checked for both the direct and the child-node path.
					if (!result.Success)
						return result.PrefixError("Failed To Build Document Published Data");
				}
						
				if (sheet.OutputCube)
				{
					// Cube lands on the node only if neither the worksheet nor the document did.
					if (!attachedAtParent)
					{
						result = PublishCube(node, user, options, sheet, zFile, false);
						attachedAtParent = true;
					}
					else
					{
							//	need to create a child node that will hold this
							//	cube version, since the other
							//	renditions are already attached at the sheet level
						itemNode = new ReportDeskNode(CATEGORY, node.NodeID, (short)0, (short)ExecSubNodeType.Cube);
						itemNode.Title = "Cube";
						itemNode.Code = sheet.Archive.SID + "-" + sheet.SheetID;
						itemNode.Link2ID = _relativeMountPoint;
						try
							{ ReportDeskData.AddNode(itemNode, user); }
						catch (System.Exception)
							{}
						// The final true argument mirrors the document case, marking that the cube
						// is published on a child node.
						result = PublishCube(itemNode, user, options, sheet, zFile, true);
					}
					if (!result.Success)
						return result.PrefixError("Failed To Build Cube Published Data");
				}
				
				// Also reached when no output flag is set, which counts as success with nothing
				// published.
				return new ReportDeskResult();
			}
			catch (System.Exception ex)
				{ return new ReportDeskResult(ex); }
		}
		#endregion
	}
	
	#endregion
}

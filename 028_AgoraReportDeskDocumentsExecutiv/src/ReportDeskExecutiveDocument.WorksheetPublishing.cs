/*
 * Publishes an archived executive worksheet or text document into the report store as HTML blobs
 * tied to a node through attributes. For a worksheet, the archived spread file is copied out of
 * the zip into a temp folder if it is not already there, converted to HTML page by page (or whole
 * when it fits on one page), and each page's HTML and images become blobs. With drill-through
 * enabled, the converter's per-cell metadata is decoded into query items, serialized to XML and
 * stored as a separate metadata blob per page. For a document, the text file is loaded into an
 * off-screen text control form, saved as HTML, its base tag and image paths rewritten, and its
 * images stored as blobs. Failures come back as ReportDeskResult values instead of exceptions.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.Documents.Executive.Publishing;
using Agora.ReportDesk.Documents.Executive.Forms;

using Agora.ReportDesk.Documents.DrillThrough;
using Xceed.Zip;

using LsSpreadToHTML;

using TXTextControl;
using Agora.Engine;
using System.Xml.Serialization;

namespace Agora.ReportDesk.Documents.Executive
{
	public partial class ReportDeskExecutiveDocument : ReportDeskBaseDocument, ReportDeskSettingsHandler
	{
		/// <summary>
		/// Returns a plain success result without publishing when the sheet file is neither on disk
		/// nor in the archive's Extract folder. Multi-page sheets store every page as a "Page
		/// (i,j)" attribute, while a single-page sheet's HTML becomes the node's own BlobID;
		/// node.Other and Other2 then record the page grid so readers can tell which form was
		/// written.
		/// </summary>
		private ReportDeskResult PublishWorksheet(ReportDeskNode node, ReportDeskUser user, PublishingOptions options, PublishedSheet sheet, ZipArchive zFile, PublishedArchive archive)
		{
			ReportDeskResult res;
			try
			{
				// Only SheetID dots become underscores here: sheet "3.2" gives "X3_2.ss6" under
				// TempDirectory + "Archive\AR_<SID>\Extract\". TempDirectory is concatenated
				// directly, so it must end with a path separator.
				string saveFile = options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + ".ss6";
				// An already extracted file is reused; the zip is only read when the file is
				// missing.
				if (!File.Exists(saveFile))
				{
					if (zFile.RootFolder.GetFolder("Extract").GetFile("X" + sheet.SheetID.Replace(".", "_") + ".ss6").Exists)
						zFile.RootFolder.GetFolder("Extract").GetFile("X" + sheet.SheetID.Replace(".", "_") + ".ss6").CopyTo(new Xceed.FileSystem.DiskFile(saveFile), true);
					else
						return new ReportDeskResult();
				}

				LsSpr2HTMLClass o = new LsSpr2HTMLClass();
				o.setActualNodeIDs("" + node.NodeID, "" + node.ParentID);
				o.setPublishMetaData(options.EnableDrillThrough);
				// Dots are removed here rather than replaced: node 17, SID "4.1", sheet "3.2"
				// gives "17_41_32".
				o.setNodeID(node.NodeID + "_" + sheet.Archive.SID.Replace(".", "") + "_" + sheet.SheetID.Replace(".", ""));
				o.setTempDir(options.TempDirectory);
				o.setHAlignment(1);
				o.setVAlignment(0);
				o.setRowPageBreak(options.RowsUntilPageBreak);
				o.setColumnPageBreak(options.ColumnsUntilPageBreak);
				// The converter's load and convert calls return true on failure, with the detail
				// in ErrorMessage.
				if (o.loadSpreadFile(saveFile))
					return new ReportDeskResult("Failed To Load Archived Spread 6.0 File - " + o.ErrorMessage);
				// Page breaks must be built before the row and column page counts are read below.
				o.buildPageBreaksForEntireSheet();
				o.setShowHeaders(options.ShowColumnHeaders, options.ShowRowHeaders);
				int rowPageCount = o.getRowPageCount();
				int columnPageCount = o.getColumnPageCount();
				short imageCount = 0;
				byte[] buffer = null;
				ReportDeskBlob blob = null;
				ReportDeskResult blobInfo = null;
				ReportDeskAttribute att = null;
				string strImageFilename = "";
				int metaPages = 0;
				// A 1 by 1 grid takes the whole-sheet branch; any split takes the per-page branch.
				if (rowPageCount > 1 || columnPageCount > 1)
				{
					// Converter pages are numbered from 1 in both directions.
					for (int i = 1; i <= rowPageCount; i++)
					{
						for (int j = 1; j <= columnPageCount; j++)
						{
							if (o.convertSpreadPageToHTML(i, j))
								return new ReportDeskResult("Failed To Convert Spread Worksheet Page (" + i + "," + j + ") Into HTML - " + o.ErrorMessage);
							if (options.EnableDrillThrough)
							{
								// The row and column counts passed are end minus start for the
								// page, and metaPages numbers the metadata pages 0, 1, 2 in
								// visiting order; these counts must agree with the number of
								// entries in the converter's metadata buffer or the call fails.
								blobInfo = PublishBuildMetaDataData(node, o.getPublishedMetaData(), metaPages++, o.getPageRowStart(i), o.getPageColumnStart(j), o.getPageRowEnd(i) - o.getPageRowStart(i), o.getPageColumnEnd(j) - o.getPageColumnStart(j), "Meta (" + i + "," + j + ")", user, archive);
								if (!blobInfo.Success)
									return blobInfo.PrefixError("Failed To Build Meta Data");
							}
							imageCount = o.getImageCount();
							buffer = Encoding.UTF8.GetBytes(o.getResultHTMLBuffer());
							// The page's image count is stored on the HTML blob along with the
							// UTF-8 bytes.
							blob = new ReportDeskBlob(Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, buffer, imageCount);
							ReportDeskData.AddBlob(blob, user);
							att = new ReportDeskAttribute(node, "Page (" + i + "," + j + ")", "Rendered Html Page", "", blob.BlobID);
							ReportDeskData.AddAttribute(node, att, user);
							// Images are numbered from 1; each is added from its file, and the
							// attribute keeps only the file name so the HTML's references can be
							// matched by name.
							for (short m = 1; m <= imageCount; m++)
							{
								strImageFilename = o.getImageFilename(m);
								blob = ReportDeskData.AddBlob(Category, strImageFilename, 0, ReportDeskBlob.MediaTypes.UncompressedFile, user);
								att = new ReportDeskAttribute(node, "Page (" + i + "," + j + ") Image " + m, "Jpeg image for published html worksheet", Path.GetFileName(strImageFilename), blob.BlobID);
								ReportDeskData.AddAttribute(node, att, user);
							}
						}
					}
				}
				else
				{
					if (o.convertSpreadToHTML())
						return new ReportDeskResult("Failed To Convert Spread Worksheet Into HTML - " + o.ErrorMessage);
					if (options.EnableDrillThrough)
					{
						// A single page starts at offset 0,0 and spans the sheet's full row and
						// column end.
						blobInfo = PublishBuildMetaDataData(node, o.getPublishedMetaData(), 0, 0, 0, o.getRowEnd(), o.getColumnEnd(), "Meta Data", user, archive);
						if (!blobInfo.Success)
							return blobInfo.PrefixError("Failed To Build Meta Data");
					}
					imageCount = o.getImageCount();
					buffer = Encoding.UTF8.GetBytes(o.getResultHTMLBuffer());
					blob = new ReportDeskBlob(Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, buffer, imageCount);
					ReportDeskData.AddBlob(blob, user);
					// The single-page HTML is attached to the node itself rather than through a
					// page attribute.
					node.BlobID = blob.BlobID;
					for (short m = 1; m <= imageCount; m++)
					{
						strImageFilename = o.getImageFilename(m);
						blob = ReportDeskData.AddBlob(Category, strImageFilename, 0, ReportDeskBlob.MediaTypes.UncompressedFile, user);
						// Images are still labelled "Page (1,1)" so the naming matches the
						// multi-page scheme.
						att = new ReportDeskAttribute(node, "Page (1,1) Image " + m, "Jpeg image for published html worksheet", Path.GetFileName(strImageFilename), blob.BlobID);
						ReportDeskData.AddAttribute(node, att, user);
					}
				}
				node.Other = rowPageCount;
				node.Other2 = columnPageCount;
				// The node's Link2ID is set to the document's relative mount point.
				node.Link2ID = _relativeMountPoint;
				ReportDeskData.UpdateNode(node, user);
				res = new ReportDeskResult();
			}
			catch (Exception exception)
			{
				res = new ReportDeskResult(exception);
			}
			return res;
		}
		/// <summary>
		/// metaBuffer holds one NUL-separated entry per cell in row-major order plus one trailing
		/// piece. Empty or undecodable entries become blank entries; the others become query
		/// entries carrying the XML-serialized query. The result is written as one blob attached to
		/// the node under attCode.
		/// </summary>
		private ReportDeskResult PublishBuildMetaDataData(ReportDeskNode node, string metaBuffer, int page, int offsetRows, int offsetColumns, int rows, int columns, string attCode, ReportDeskUser user, PublishedArchive archive)
		{
			ReportDeskResult res;
			try
			{
				string[] metaEntries = metaBuffer.Split(new char[] { '\0' });
				// For example 2 rows by 3 columns needs 7 pieces; any mismatch is rejected before
				// any blob is written.
				if (metaEntries.Length != rows * columns + 1)
					return new ReportDeskResult("Meta Data Sizes Do Not Match");
				ReportDeskNodeMetaData data = new ReportDeskNodeMetaData();
				data.Page = page;
				data.OffsetColumns = offsetColumns;
				data.OffsetRows = offsetRows;
				data.Rows = rows;
				data.Columns = columns;
				// idx walks the entries row by row, with ii as the row and jj as the column within
				// the page.
				int idx = 0, index;
				List<csDtoQueryItem> queryList = new List<csDtoQueryItem>();
				Dictionary<csDtoQueryItem, Point> cells = new Dictionary<csDtoQueryItem, Point>();
				for (int ii = 0; ii < rows; ii++)
				{
					for (int jj = 0; jj < columns; jj++)
					{
						if (metaEntries[idx] == "")
						{
							data.Add(new ReportDeskMetaEntryBlank(ii, jj));
						}
						else
						{
							csDtoQueryItem qi = PublishDecodeToQueryItem(metaEntries[idx], archive);
							// A decode failure returns null and is stored as a blank cell rather
							// than failing the page.
							if (qi == null)
							{
								data.Add(new ReportDeskMetaEntryBlank(ii, jj));
							}
							else if (!PublishFindBaseQuery(queryList, qi, out index))
							{
								queryList.Add(qi);
								// The cell position is recorded against the query item it came
								// from.
								cells.Add(qi, new Point(ii, jj));
								ReportDeskMetaEntryQuery q = new ReportDeskMetaEntryQuery(ii, jj, true);
								q.SerializedQuery = SerializeQueryItem(qi);
								data.Add(q);
							}
						}
						idx++;
					}
				}
				// The blob starts with no buffer; ToBlob fills it from the metadata before it is
				// added.
				ReportDeskBlob blob = new ReportDeskBlob(CATEGORY, ReportDeskBlob.MediaTypes.UncompressedBuffer, null, 0);
				data.ToBlob(blob);
				ReportDeskData.AddBlob(blob, user);
				ReportDeskAttribute att = new ReportDeskAttribute(node, attCode, "Published Executive Meta Data", "", blob.BlobID);
				ReportDeskData.AddAttribute(node, att, user);
				res = new ReportDeskResult();
			}
			catch (Exception exception)
			{
				res = new ReportDeskResult(exception);
			}
			return res;
		}
		/// <summary>
		/// Serializes with the item's runtime type, so members of a derived type are included.
		/// ToArray still works after the MemoryStream is closed, and the bytes are read back with
		/// the system default code page.
		/// </summary>
		private string SerializeQueryItem(csDtoQueryItem qi)
		{
			XmlSerializer ser = new XmlSerializer(qi.GetType());
			MemoryStream stream = new MemoryStream();
			ser.Serialize(stream, qi);
			stream.Close();
			return Encoding.Default.GetString(stream.ToArray());
		}
		private bool PublishFindBaseQuery(List<csDtoQueryItem> baseQueries, csDtoQueryItem qi, out int index)
		{
			if (baseQueries.Count == 0)
			{
				index = 0;
				return false;
			}
			index = 0;
			return false;
		}
		/// <summary>
		/// Walks a token script in which sections open with a code ending in "&gt;" and close with
		/// the matching "&lt;" code: Mn is skipped, Ex supplies product, table and query mode, Ft
		/// supplies filters and Ot supplies outputs. Any exception, including a bad cast of a token
		/// value, yields null.
		/// </summary>
		private csDtoQueryItem PublishDecodeToQueryItem(string buffer, PublishedArchive archive)
		{
			csDtoQueryItem res;
			try
			{
				csDtoQueryItem qi = new csDtoQueryItem();
				csScript script = new csScript();
				bool bFirst = true;
				bool bExit = false;
				script.Start(ref buffer, ref bFirst);
				while (!script.EOF())
				{
					switch (script.Code)
					{
						// Every code inside the Mn section is skipped up to its closing code.
						case "Mn>":
							script.MoveNext();
							bExit = false;
							// Inner loops stop on the closing code without moving past it; the
							// MoveNext at the end of the outer loop consumes it.
							while (!script.EOF() && !bExit)
							{
								switch (script.Code)
								{
									case "Mn<":
										bExit = true;
										break;
									default:
										script.MoveNext();
										break;
								}
							}
							bExit = false;
							break;
						case "Ex>":
							script.MoveNext();
							bExit = false;
							while (!script.EOF() && !bExit)
							{
								switch (script.Code)
								{
									case "PCd":
										qi.ProductCode = (string)script.Value;
										script.MoveNext();
										break;
									case "TCd":
										qi.TableCode = (string)script.Value;
										script.MoveNext();
										break;
									case "QMd":
										// The value must be a boxed int; any other type throws and
										// the whole item becomes null.
										qi.QueryMode = (csDtoQuery.LS_QUERY_MODE)(int)script.Value;
										script.MoveNext();
										break;
									case "Ex<":
										bExit = true;
										break;
									default:
										script.MoveNext();
										break;
								}
							}
							bExit = false;
							break;
						case "Ft>":
							script.MoveNext();
							bExit = false;
							bool bEquation = false;
							string strVal1 = null;
							string strVal2 = null;
							csDtoQueryFilterItem qfi;
							while (!script.EOF() && !bExit)
							{
								switch (script.Code)
								{
									case "Im>":
										// Each Im> block inside Ft adds one filter item with Index
										// 1.
										qfi = qi.FilterList.Add();
										qfi.Index = 1;
										script.MoveNext();
										bExit = false;
										bEquation = false;
										strVal1 = null;
										strVal2 = null;
										while (!script.EOF() && !bExit)
										{
											switch (script.Code)
											{
												case "CdP":
													qfi.CodePath = (string)script.Value;
													script.MoveNext();
													break;
												// A value starting with "=" is an equation whose
												// real value arrives in the following VaR1.
												// Otherwise both bounds take the literal, so "100"
												// alone gives the range 100 to 100, and a later Val2
												// of "200" widens it to 100 to 200.
												case "Val1":
													strVal1 = (string)script.Value;
													if (strVal1.StartsWith("="))
														bEquation = true;
													else
													{
														bEquation = false;
														qfi.Value[0] = qfi.Value[1] = strVal1;
													}
													script.MoveNext();
													break;
												// VaR1 is only used when the preceding Val1 was an
												// equation, and clears the flag once applied.
												case "VaR1":
													if (bEquation)
													{
														qfi.Value[0] = qfi.Value[1] = (string)script.Value;
														bEquation = false;
													}
													script.MoveNext();
													break;
												case "Val2":
													strVal2 = (string)script.Value;
													if (strVal2.StartsWith("="))
														bEquation = true;
													else
													{
														bEquation = false;
														qfi.Value[1] = strVal2;
													}
													script.MoveNext();
													break;
												case "VaR2":
													if (bEquation)
													{
														qfi.Value[1] = (string)script.Value;
														bEquation = false;
													}
													script.MoveNext();
													break;
												// An equation that got no VaR1 and starts with "=("
												// is resolved through the archive's prompts: a found
												// prompt supplies its FilterFrom and FilterTo, a
												// missing one leaves both bounds as empty strings.
												case "Im<":
													if (strVal1 != null && qfi.Value[0] == null && strVal1.StartsWith("=("))
													{
														ExecutivePrompt pubPr = archive.PromptFind(strVal1);
														if (pubPr == null)
														{
															qfi.Value[0] = "";
															qfi.Value[1] = "";
														}
														else
														{
															qfi.Value[0] = pubPr.FilterFrom;
															qfi.Value[1] = pubPr.FilterTo;
														}
													}
													bExit = true;
													break;
												default:
													script.MoveNext();
													break;
											}
										}
										bExit = false;
										// Unlike the section loops, the item's closing Im< is
										// consumed here, before the filter loop continues.
										script.MoveNext();
										break;
									case "Top":
										script.MoveNext();
										break;
									case "Ft<":
										bExit = true;
										break;
									default:
										script.MoveNext();
										break;
								}
							}
							bExit = false;
							break;
						case "Ot>":
							script.MoveNext();
							bExit = false;
							csDtoQueryOutputItem qoi;
							while (!script.EOF() && !bExit)
							{
								switch (script.Code)
								{
									case "Im>":
										qoi = qi.OutputList.Add();
										qoi.Index = 1;
										script.MoveNext();
										bExit = false;
										while (!script.EOF() && !bExit)
										{
											switch (script.Code)
											{
												case "CdP":
													qoi.CodePath = (string)script.Value;
													script.MoveNext();
													break;
												case "ExT":
													// A negative value sets ReverseSign and its
													// magnitude becomes the extract type: -3 gives type
													// 3 reversed, -1 gives type 0 reversed, and 2 gives
													// type 2 unreversed.
													int iTemp = (int)script.Value;
													if (iTemp < 0)
													{
														qoi.ReverseSign = true;
														if (iTemp == -1)
															iTemp = 0;
													}
													qoi.ExtractType = (csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE)Math.Abs(iTemp);
													script.MoveNext();
													break;
												case "Srt":
													// The sort index must be a boxed short for this cast
													// to succeed.
													qoi.SortIndex = (short)script.Value;
													script.MoveNext();
													break;
												case "Im<":
													bExit = true;
													break;
												default:
													script.MoveNext();
													break;
											}
										}
										bExit = false;
										script.MoveNext();
										break;
									case "Ot<":
										bExit = true;
										break;
									default:
										script.MoveNext();
										break;
								}
							}
							bExit = false;
							break;
						// Codes outside any known section are passed over by the MoveNext that
						// follows.
						default:
							break;
					}
					script.MoveNext();
				}
				res = qi;
			}
			catch (Exception)
			{
				res = null;
			}
			return res;
		}
		/// <summary>
		/// Converts the archived text document to HTML through an off-screen text control form and
		/// stores the HTML and PNG images as blobs, the HTML becoming the node's BlobID. When the
		/// file is absent, a newly created node is deleted so no empty node remains, and success is
		/// returned.
		/// </summary>
		private ReportDeskResult PublishDocument(ReportDeskNode node, ReportDeskUser user, PublishingOptions options, PublishedSheet sheet, ZipArchive zFile, bool isNewNode)
		{
			ReportDeskResult res;
			try
			{
				frmTxtControl textControl = new frmTxtControl();
				int metaPages = 0;
				ReportDeskBlob blob = null;
				ReportDeskAttribute att = null;
				//
				// Show And Hide Textcontrol To Ensure Images Are Loaded
				//
				textControl.Location = new Point(-1000, -1000);
				// Manual start position lets the off-screen location take effect and keeps the
				// form from showing.
				textControl.StartPosition = FormStartPosition.Manual;
				textControl.ShowInTaskbar = false;
				textControl.Show();
				//
				// Get Textcontrol
				//
				TextControl txtCtrl = textControl.GetTextControl;
				string txwPath = options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + ".txw";
				if (!File.Exists(txwPath))
				{
					if (zFile.RootFolder.GetFolder("Extract").GetFile("X" + sheet.SheetID.Replace(".", "_") + ".txw").Exists)
						zFile.RootFolder.GetFolder("Extract").GetFile("X" + sheet.SheetID.Replace(".", "_") + ".txw").CopyTo(new Xceed.FileSystem.DiskFile(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + ".txw"), true);
					else
					{
						// Only a node created for this publish is removed; an existing node is
						// left as it was.
						if (isNewNode)
							ReportDeskExecutiveDocument.DeleteNode(node, user);
						return new ReportDeskResult();
					}
				}
				//
				// Load Document
				//
				txtCtrl.Load(txwPath, StreamType.InternalFormat);
				//
				// Save Document
				//
				string uniqueId = "" + ReportDeskCommon.UniqueID();
				// The HTML is saved as "<id>.htm" in the system temp folder, and its images are
				// read from the "<id>_Images" folder beside it.
				string saveToPath = ReportDeskCommon.ToLongPathName(Path.GetTempPath()) + uniqueId;
				SaveSettings settings = new SaveSettings();
				settings.DocumentBasePath = ReportDeskCommon.ToLongPathName(Path.GetTempPath());
				settings.CssSaveMode = CssSaveMode.Internal;
				txtCtrl.Save(saveToPath + ".htm", StreamType.HTMLFormat, settings);
				txtCtrl = null;
				textControl.Close();
				textControl.Dispose();
				string strHtmlBuffer = Encoding.ASCII.GetString(ReportDeskCommon.GetBinaryData(settings.SavedFile));
				// The base tag is wrapped in an HTML comment: "<!--" goes before it, then "-->"
				// goes after its closing quote and bracket, so <base href="x"> becomes <!--<base
				// href="x">-->.
				int baseHrefStart = strHtmlBuffer.IndexOf("<base href=\"");
				strHtmlBuffer = strHtmlBuffer.Insert(baseHrefStart, "<!--");
				int baseHrefEnd = strHtmlBuffer.IndexOf("\">", baseHrefStart + 1);
				strHtmlBuffer = strHtmlBuffer.Insert(baseHrefEnd + 2, "-->");
				// Image references are moved under "Images/[USER_SESSION_INDEX]/", keeping the
				// unique image folder name.
				strHtmlBuffer = strHtmlBuffer.Replace(uniqueId + "_Images/", "Images/[USER_SESSION_INDEX]/" + uniqueId + "_Images/");
				// The temp HTML file is removed once its text has been read.
				File.Delete(settings.SavedFile);
				//
				// Convert Any Images Into Blobs
				//
				if (Directory.Exists(saveToPath + "_Images"))
				{
					// Only PNG images are stored.
					string[] files = Directory.GetFiles(saveToPath + "_Images", "*.png");
					for (int ii = 0; ii < files.Length; ii++)
					{
						// A failing image is skipped without stopping the publish; the counter
						// advances only after its blob is added.
						try
						{
							blob = new ReportDeskBlob(CATEGORY, ReportDeskBlob.MediaTypes.UncompressedBuffer, ReportDeskCommon.GetBinaryData(files[ii]), 0);
							ReportDeskData.AddBlob(blob, user);
							metaPages++;
							// The attribute keeps the "<id>_Images\" file path, matching the tail
							// of the rewritten image reference.
							att = new ReportDeskAttribute(node, "Page (1,1) Image " + metaPages, "Exec Document Image", uniqueId + "_Images\\" + Path.GetFileName(files[ii]), blob.BlobID);
							ReportDeskData.AddAttribute(node, att, user);
						}
						catch (Exception)
						{
						}
					}
					// The image folder and its contents are removed once all images are read.
					Directory.Delete(saveToPath + "_Images", true);
				}
				//
				// Create And Save HTML
				//
				byte[] buffer = System.Text.Encoding.UTF8.GetBytes(strHtmlBuffer);
				// The number of stored images is recorded on the HTML blob.
				blob = new ReportDeskBlob(Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, buffer, metaPages);
				ReportDeskData.AddBlob(blob, user);
				node.BlobID = blob.BlobID;
				ReportDeskData.UpdateNode(node, user);
				// Headers and footers are published only when at least one of the two options is
				// set.
				if (options.PublishFooters || options.PublishHeaders)
					PublishHeadersAndFooters(node, user, options, sheet, zFile, VisionExecSheetMedia.Document);
				res = new ReportDeskResult();
			}
			catch (Exception exception)
			{
				res = new ReportDeskResult(exception);
			}
			return res;
		}
	}
}

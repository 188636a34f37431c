/*
 * Converts the header and footer text of one published sheet into HTML fragments and stores them,
 * with any embedded images, as attributes on a report node. Up to three header parts (slots 1–3)
 * and three footer parts (slots 4–6) are copied out of the archive's Extract folder into a temp
 * folder on disk. Each part found is loaded into a text control on a hidden form, exported to
 * HTML, and placed as one cell of a three-column table. Images from each export are stored as
 * separate blobs and attributes. One image counter is shared by all six slots. The off-screen form
 * is created first and closed at the end of a successful run.
 */
namespace Agora.ReportDesk.Documents.Executive
{
    #region Using Directives

    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Text;
    using System.Windows.Forms;
    using System.Linq;

    using Xceed.Zip;
    using Xceed.FileSystem;

    using Agora.Athena;
    using Agora.Common.Alert;
    using Agora.Common.Base;
    using Agora.Engine;

    using Agora.ReportDesk.Data;
    using Agora.ReportDesk.Common;
    using Agora.ReportDesk.Documents.Executive.Publishing;

    #endregion

    public partial class ReportDeskExecutiveDocument : ReportDeskBaseDocument, ReportDeskSettingsHandler
    {
        /// <summary>
        /// Returns an empty ReportDeskResult on success, or one wrapping the exception if any step
        /// throws. Images that fail to store are skipped, so they do not cause a failure result.
        /// The node gets up to four kinds of attributes: "Sheet Header", "Sheet Footer", one
        /// "Header Footer N" per stored image, and "Header Footer Image Count".
        /// </summary>
        private ReportDeskResult PublishHeadersAndFooters(ReportDeskNode node, ReportDeskUser user, PublishingOptions options, PublishedSheet sheet, ZipArchive zFile, VisionExecSheetMedia media)
        {
            // These hold the most recently created blob and attribute. They are reassigned for
            // every image and for each HTML fragment, so after the call they only reflect the last
            // one added.
            ReportDeskBlob blob = null;
            ReportDeskAttribute attr = null;
            HtmlHelper htm;
            Forms.frmTxtControl frmTxt;
            ReportDeskResult res;

            try
            {
                htm = new HtmlHelper();
                // The form only hosts the text control that does the load and HTML export. It is
                // shown so the control lives on a real window, but it is placed where the user
                // cannot see it.
                frmTxt = new Forms.frmTxtControl();

                // This is not part of the original plan, so we need to initialize this ugly form up
                frmTxt.Location = new System.Drawing.Point(-1000, -1000);
                // Manual start position is what makes the Location set just above take effect.
                // Without it, Windows would choose where to place the form and it could appear on
                // screen.
                frmTxt.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
                frmTxt.ShowInTaskbar = false;
                frmTxt.Show();

                // One control is reused for all six slots. Each Load replaces the previous
                // content, so the slots must be processed one at a time, exactly as written.
                var headerFooterTxtControl = frmTxt.GetTextControl;

                // Numbers the image attributes across both headers and footers. With two images in
                // the left header and one in the centre footer, the names are "Header Footer 0",
                // "Header Footer 1" and "Header Footer 2", and the final count is 3.
                var imageFileCnt = 0;

                // The whole header block is skipped only when PublishHeaders compares equal to
                // false. In that case no "Sheet Header" attribute is written.
                if (options.PublishHeaders != false)
                {
                    // Archive entry names are X, then the sheet ID with dots changed to
                    // underscores, then _HF, the numeric media value, the slot number and R.txw.
                    // For sheet "1.2" and media value 3, slot 1 is "X1_2_HF3_1R.txw". The copy
                    // overwrites any file already at the disk path. TempDirectory is joined with
                    // no separator added, so it must already end in one.
                    if (zFile.RootFolder.GetFolder("Extract").GetFile(string.Format("X{0}_HF{1}_{2}R.txw", sheet.SheetID.Replace(".", "_"), (int)media, 1)).Exists == true)
                        zFile.RootFolder.GetFolder("Extract").GetFile(string.Format("X{0}_HF{1}_{2}R.txw", sheet.SheetID.Replace(".", "_"), (int)media, 1)).CopyTo(new DiskFile(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_1R.txw"), true);

                    if (zFile.RootFolder.GetFolder("Extract").GetFile(string.Format("X{0}_HF{1}_{2}R.txw", sheet.SheetID.Replace(".", "_"), (int)media, 2)).Exists == true)
                        zFile.RootFolder.GetFolder("Extract").GetFile(string.Format("X{0}_HF{1}_{2}R.txw", sheet.SheetID.Replace(".", "_"), (int)media, 2)).CopyTo(new DiskFile(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_2R.txw"), true);

                    if (zFile.RootFolder.GetFolder("Extract").GetFile(string.Format("X{0}_HF{1}_{2}R.txw", sheet.SheetID.Replace(".", "_"), (int)media, 3)).Exists == true)
                        zFile.RootFolder.GetFolder("Extract").GetFile(string.Format("X{0}_HF{1}_{2}R.txw", sheet.SheetID.Replace(".", "_"), (int)media, 3)).CopyTo(new DiskFile(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_3R.txw"), true);

                    // The helper builds into one buffer that is reused for the footer, so it is
                    // cleared at the start of each block.
                    htm.clear();
                    // A full-width table with one row and three cells, sized 33%, 34% and 33%,
                    // holds the left, centre and right parts.
                    htm.startTable(0, 0, 0, "100%");
                    htm.startTableRow();
                    htm.startTableData(true, "33%");

                    // The disk path, not the archive entry, decides whether a cell gets content.
                    // If no file exists at that path, the cell gets a space so all three columns
                    // are still produced.
                    if (File.Exists(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_1R.txw"))
                    {
                        // Loads the text in the control's own internal format. An unreadable file
                        // throws, which ends the whole method through the outer catch.
                        headerFooterTxtControl.Load(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_1R.txw", TXTextControl.StreamType.InternalFormat);

                        // Uses a fresh unique name for each export. This keeps the .htm file and
                        // its _Images folder from clashing with earlier slots or other runs in the
                        // shared temp folder.
                        var htmFile = "" + ReportDeskCommon.UniqueID();
                        var htmPath = ReportDeskCommon.ToLongPathName(Path.GetTempPath()) + htmFile;

                        // Setting the base path to the temp folder makes the export write image
                        // references relative to it, as "<name>_Images/...". Internal CSS mode
                        // keeps the styles inside the HTML instead of a separate stylesheet file.
                        TXTextControl.SaveSettings sett = new TXTextControl.SaveSettings();
                        sett.DocumentBasePath = ReportDeskCommon.ToLongPathName(Path.GetTempPath());
                        sett.CssSaveMode = TXTextControl.CssSaveMode.Internal;

                        // Writes "<name>.htm" to the temp folder. Any images are written into
                        // "<name>_Images" next to it, which the code below reads and then deletes.
                        headerFooterTxtControl.Save(htmPath + ".htm", TXTextControl.StreamType.HTMLFormat, sett);

                        //Add tag to get around problem with HTML export from Text Control
                        string txtBuf = Encoding.ASCII.GetString(ReportDeskCommon.GetBinaryData(sett.SavedFile));
                        // The text is decoded as ASCII, so any byte above 127 becomes '?'. If no
                        // base tag is present, IndexOf returns -1 and the Insert below throws,
                        // which sends the whole method to the failure result.
                        int baseHrefIdx = txtBuf.IndexOf("<base href=\"");
                        // Places an opening comment marker just before the base tag.
                        txtBuf = txtBuf.Insert(baseHrefIdx, "<!--");
                        // After the four-character insert, the tag now starts at baseHrefIdx + 4.
                        // Searching from baseHrefIdx + 1 still finds the tag's own closing
                        // quote-bracket, and + 2 steps past it. So <base href="X"> becomes
                        // <!--<base href="X">--> and no longer affects links on the page that
                        // hosts this fragment.
                        txtBuf = txtBuf.Insert(txtBuf.IndexOf("\">", baseHrefIdx + 1) + 2, "-->");
                        // Puts the "[USER_SESSION_INDEX]" token in front of every image reference
                        // from this export. For example, "123_Images/a.png" becomes
                        // "[USER_SESSION_INDEX]123_Images/a.png".
                        txtBuf = txtBuf.Replace(htmFile + "_Images/", "[USER_SESSION_INDEX]" + htmFile + "_Images/");
                        // The HTML file is only needed long enough to read it back. Deleting it
                        // leaves just the image folder to clean up.
                        File.Delete(sett.SavedFile);

                        // The whole exported document, including its head and style, goes into
                        // this table cell unchanged apart from the edits above.
                        htm.add(txtBuf);

                        // Text without pictures produces no image folder, so this block is
                        // skipped.
                        if (System.IO.Directory.Exists(htmPath + "_Images"))
                        {
                            // Only .png files are collected. Any other file type in the folder is
                            // not stored, but is still removed by the recursive delete below.
                            var imgFiles = System.IO.Directory.GetFiles(htmPath + "_Images", "*.png");

                            for (int i = 0; i < imgFiles.Length; i++)
                            {
                                try
                                {
                                    // Each image's bytes go into a separate uncompressed blob. Any
                                    // failure while storing one image is caught below and skipped
                                    // silently, and the loop moves on to the next file.
                                    blob = new ReportDeskBlob(CATEGORY, ReportDeskBlob.MediaTypes.UncompressedBuffer, ReportDeskCommon.GetBinaryData(imgFiles[i]), 0);
                                    ReportDeskData.AddBlob(blob, user);

                                    // The attribute value is the image's path relative to the temp
                                    // folder, using a backslash ("123_Images\a.png"). The HTML
                                    // uses a forward slash and the session token, so anything
                                    // matching them must convert between the two. The blob ID
                                    // links the attribute to the stored bytes.
                                    attr = new ReportDeskAttribute(node, "Header Footer " + imageFileCnt, "Exec Header Footer Image", htmFile + "_Images\\" + System.IO.Path.GetFileName(imgFiles[i]), blob.BlobID);
                                    // The counter increases only after the blob is stored and the
                                    // attribute is built. It increases before AddAttribute, so a
                                    // failure in AddAttribute still uses up a number.
                                    imageFileCnt++;

                                    ReportDeskData.AddAttribute(node, attr, user);
                                }
                                catch (Exception)
                                {
                                }
                            }

                            // Removes the image folder and anything left in it, now that the
                            // images are stored as blobs.
                            System.IO.Directory.Delete(htmPath + "_Images", true);
                        }
                    }
                    else
                        htm.addSpace();

                    htm.endTableData();
                    // The centre cell follows the same steps as the left cell, using slot 2.
                    htm.startTableData(true, "34%");
                    if (File.Exists(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_2R.txw"))
                    {
                        headerFooterTxtControl.Load(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_2R.txw", TXTextControl.StreamType.InternalFormat);

                        var htmFile = "" + ReportDeskCommon.UniqueID();
                        var htmPath = ReportDeskCommon.ToLongPathName(Path.GetTempPath()) + htmFile;

                        TXTextControl.SaveSettings sett = new TXTextControl.SaveSettings();
                        sett.DocumentBasePath = ReportDeskCommon.ToLongPathName(Path.GetTempPath());
                        sett.CssSaveMode = TXTextControl.CssSaveMode.Internal;

                        headerFooterTxtControl.Save(htmPath + ".htm", TXTextControl.StreamType.HTMLFormat, sett);

                        //Add tag to get around problem with HTML export from Text Control
                        string txtBuf = Encoding.ASCII.GetString(ReportDeskCommon.GetBinaryData(sett.SavedFile));
                        int baseHrefIdx = txtBuf.IndexOf("<base href=\"");
                        txtBuf = txtBuf.Insert(baseHrefIdx, "<!--");
                        txtBuf = txtBuf.Insert(txtBuf.IndexOf("\">", baseHrefIdx + 1) + 2, "-->");
                        txtBuf = txtBuf.Replace(htmFile + "_Images/", "[USER_SESSION_INDEX]" + htmFile + "_Images/");
                        File.Delete(sett.SavedFile);

                        htm.add(txtBuf);

                        if (System.IO.Directory.Exists(htmPath + "_Images"))
                        {
                            var imgFiles = System.IO.Directory.GetFiles(htmPath + "_Images", "*.png");

                            for (int i = 0; i < imgFiles.Length; i++)
                            {
                                try
                                {
                                    blob = new ReportDeskBlob(CATEGORY, ReportDeskBlob.MediaTypes.UncompressedBuffer, ReportDeskCommon.GetBinaryData(imgFiles[i]), 0);
                                    ReportDeskData.AddBlob(blob, user);
                                    attr = new ReportDeskAttribute(node, "Header Footer " + imageFileCnt, "Exec Header Footer Image", htmFile + "_Images\\" + System.IO.Path.GetFileName(imgFiles[i]), blob.BlobID);
                                    imageFileCnt++;

                                    ReportDeskData.AddAttribute(node, attr, user);
                                }
                                catch (Exception)
                                {
                                }
                            }

                            System.IO.Directory.Delete(htmPath + "_Images", true);
                        }
                    }
                    else
                        htm.addSpace();

                    htm.endTableData();
                    // The right cell follows the same steps, using slot 3.
                    htm.startTableData(true, "33%");

                    if (File.Exists(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_3R.txw"))
                    {
                        headerFooterTxtControl.Load(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_3R.txw", TXTextControl.StreamType.InternalFormat);

                        var htmFile = "" + ReportDeskCommon.UniqueID();
                        var htmPath = ReportDeskCommon.ToLongPathName(Path.GetTempPath()) + htmFile;

                        TXTextControl.SaveSettings sett = new TXTextControl.SaveSettings();
                        sett.DocumentBasePath = ReportDeskCommon.ToLongPathName(Path.GetTempPath());
                        sett.CssSaveMode = TXTextControl.CssSaveMode.Internal;

                        headerFooterTxtControl.Save(htmPath + ".htm", TXTextControl.StreamType.HTMLFormat, sett);

                        //Add tag to get around problem with HTML export from Text Control
                        string txtBuf = Encoding.ASCII.GetString(ReportDeskCommon.GetBinaryData(sett.SavedFile));
                        int baseHrefIdx = txtBuf.IndexOf("<base href=\"");
                        txtBuf = txtBuf.Insert(baseHrefIdx, "<!--");
                        txtBuf = txtBuf.Insert(txtBuf.IndexOf("\">", baseHrefIdx + 1) + 2, "-->");
                        txtBuf = txtBuf.Replace(htmFile + "_Images/", "[USER_SESSION_INDEX]" + htmFile + "_Images/");
                        File.Delete(sett.SavedFile);

                        htm.add(txtBuf);

                        if (System.IO.Directory.Exists(htmPath + "_Images"))
                        {
                            var imgFiles = System.IO.Directory.GetFiles(htmPath + "_Images", "*.png");

                            for (int i = 0; i < imgFiles.Length; i++)
                            {
                                try
                                {
                                    blob = new ReportDeskBlob(CATEGORY, ReportDeskBlob.MediaTypes.UncompressedBuffer, ReportDeskCommon.GetBinaryData(imgFiles[i]), 0);
                                    ReportDeskData.AddBlob(blob, user);
                                    attr = new ReportDeskAttribute(node, "Header Footer " + imageFileCnt, "Exec Header Footer Image", htmFile + "_Images\\" + System.IO.Path.GetFileName(imgFiles[i]), blob.BlobID);
                                    imageFileCnt++;

                                    ReportDeskData.AddAttribute(node, attr, user);
                                }
                                catch (Exception)
                                {
                                }
                            }

                            System.IO.Directory.Delete(htmPath + "_Images", true);
                        }

                    }
                    else
                        htm.addSpace();

                    // The row and table must be closed in this order, cell, row, then table,
                    // before the buffer is serialised.
                    htm.endTableData();
                    htm.endTableRow();
                    htm.endTable();

                    // The finished header table is stored as UTF-8 bytes. This blob uses Category,
                    // while the image blobs above use CATEGORY.
                    blob = new ReportDeskBlob(Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, Encoding.UTF8.GetBytes(htm.ToString()), 0);
                    ReportDeskData.AddBlob(blob, user);
                    // The header HTML is found through this attribute's blob ID. Its value string
                    // is empty.
                    attr = new ReportDeskAttribute(node, "Sheet Header", "Header HTML for sheet", "", blob.BlobID);
                    ReportDeskData.AddAttribute(node, attr, user);
                }

                // The footer block repeats the header steps with slots 4, 5 and 6. It keeps the
                // same helper, text control and image counter, so image numbering continues from
                // where the headers stopped.
                if (options.PublishFooters != false)
                {
                    // Uses the same naming as the header copy, with slot 4, for example
                    // "X1_2_HF3_4R.txw".
                    if (zFile.RootFolder.GetFolder("Extract").GetFile(string.Format("X{0}_HF{1}_{2}R.txw", sheet.SheetID.Replace(".", "_"), (int)media, 4)).Exists == true)
                        zFile.RootFolder.GetFolder("Extract").GetFile(string.Format("X{0}_HF{1}_{2}R.txw", sheet.SheetID.Replace(".", "_"), (int)media, 4)).CopyTo(new DiskFile(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_4R.txw"), true);

                    if (zFile.RootFolder.GetFolder("Extract").GetFile(string.Format("X{0}_HF{1}_{2}R.txw", sheet.SheetID.Replace(".", "_"), (int)media, 5)).Exists == true)
                        zFile.RootFolder.GetFolder("Extract").GetFile(string.Format("X{0}_HF{1}_{2}R.txw", sheet.SheetID.Replace(".", "_"), (int)media, 5)).CopyTo(new DiskFile(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_5R.txw"), true);

                    if (zFile.RootFolder.GetFolder("Extract").GetFile(string.Format("X{0}_HF{1}_{2}R.txw", sheet.SheetID.Replace(".", "_"), (int)media, 6)).Exists == true)
                        zFile.RootFolder.GetFolder("Extract").GetFile(string.Format("X{0}_HF{1}_{2}R.txw", sheet.SheetID.Replace(".", "_"), (int)media, 6)).CopyTo(new DiskFile(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_6R.txw"), true);

                    // Clearing the buffer drops the header table built above, which has already
                    // been stored.
                    htm.clear();
                    htm.startTable(0, 0, 0, "100%");
                    htm.startTableRow();
                    htm.startTableData(true, "33%");

                    // Left footer cell, from slot 4. A missing file gives a space-filled cell.
                    if (File.Exists(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_4R.txw"))
                    {
                        headerFooterTxtControl.Load(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_4R.txw", TXTextControl.StreamType.InternalFormat);

                        var htmFile = "" + ReportDeskCommon.UniqueID();
                        var htmPath = ReportDeskCommon.ToLongPathName(Path.GetTempPath()) + htmFile;

                        TXTextControl.SaveSettings sett = new TXTextControl.SaveSettings();
                        sett.DocumentBasePath = ReportDeskCommon.ToLongPathName(Path.GetTempPath());
                        sett.CssSaveMode = TXTextControl.CssSaveMode.Internal;

                        headerFooterTxtControl.Save(htmPath + ".htm", TXTextControl.StreamType.HTMLFormat, sett);

                        //Add tag to get around problem with HTML export from Text Control
                        string txtBuf = Encoding.ASCII.GetString(ReportDeskCommon.GetBinaryData(sett.SavedFile));
                        int baseHrefIdx = txtBuf.IndexOf("<base href=\"");
                        txtBuf = txtBuf.Insert(baseHrefIdx, "<!--");
                        txtBuf = txtBuf.Insert(txtBuf.IndexOf("\">", baseHrefIdx + 1) + 2, "-->");
                        txtBuf = txtBuf.Replace(htmFile + "_Images/", "[USER_SESSION_INDEX]" + htmFile + "_Images/");
                        File.Delete(sett.SavedFile);

                        htm.add(txtBuf);

                        if (System.IO.Directory.Exists(htmPath + "_Images"))
                        {
                            var imgFiles = System.IO.Directory.GetFiles(htmPath + "_Images", "*.png");

                            for (int i = 0; i < imgFiles.Length; i++)
                            {
                                try
                                {
                                    blob = new ReportDeskBlob(CATEGORY, ReportDeskBlob.MediaTypes.UncompressedBuffer, ReportDeskCommon.GetBinaryData(imgFiles[i]), 0);
                                    ReportDeskData.AddBlob(blob, user);
                                    attr = new ReportDeskAttribute(node, "Header Footer " + imageFileCnt, "Exec Header Footer Image", htmFile + "_Images\\" + System.IO.Path.GetFileName(imgFiles[i]), blob.BlobID);
                                    imageFileCnt++;

                                    ReportDeskData.AddAttribute(node, attr, user);
                                }
                                catch (Exception)
                                {
                                }
                            }

                            System.IO.Directory.Delete(htmPath + "_Images", true);
                        }
                    }
                    else
                        htm.addSpace();

                    htm.endTableData();
                    htm.startTableData(true, "34%");
                    // Centre footer cell, from slot 5, with the same export, marker and image
                    // handling as the other cells.
                    if (File.Exists(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_5R.txw"))
                    {
                        headerFooterTxtControl.Load(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_5R.txw", TXTextControl.StreamType.InternalFormat);

                        var htmFile = "" + ReportDeskCommon.UniqueID();
                        var htmPath = ReportDeskCommon.ToLongPathName(Path.GetTempPath()) + htmFile;

                        TXTextControl.SaveSettings sett = new TXTextControl.SaveSettings();
                        sett.DocumentBasePath = ReportDeskCommon.ToLongPathName(Path.GetTempPath());
                        sett.CssSaveMode = TXTextControl.CssSaveMode.Internal;

                        headerFooterTxtControl.Save(htmPath + ".htm", TXTextControl.StreamType.HTMLFormat, sett);

                        //Add tag to get around problem with HTML export from Text Control
                        string txtBuf = Encoding.ASCII.GetString(ReportDeskCommon.GetBinaryData(sett.SavedFile));
                        int baseHrefIdx = txtBuf.IndexOf("<base href=\"");
                        txtBuf = txtBuf.Insert(baseHrefIdx, "<!--");
                        txtBuf = txtBuf.Insert(txtBuf.IndexOf("\">", baseHrefIdx + 1) + 2, "-->");
                        txtBuf = txtBuf.Replace(htmFile + "_Images/", "[USER_SESSION_INDEX]" + htmFile + "_Images/");
                        File.Delete(sett.SavedFile);

                        htm.add(txtBuf);

                        if (System.IO.Directory.Exists(htmPath + "_Images"))
                        {
                            var imgFiles = System.IO.Directory.GetFiles(htmPath + "_Images", "*.png");

                            for (int i = 0; i < imgFiles.Length; i++)
                            {
                                try
                                {
                                    blob = new ReportDeskBlob(CATEGORY, ReportDeskBlob.MediaTypes.UncompressedBuffer, ReportDeskCommon.GetBinaryData(imgFiles[i]), 0);
                                    ReportDeskData.AddBlob(blob, user);
                                    attr = new ReportDeskAttribute(node, "Header Footer " + imageFileCnt, "Exec Header Footer Image", htmFile + "_Images\\" + System.IO.Path.GetFileName(imgFiles[i]), blob.BlobID);
                                    imageFileCnt++;

                                    ReportDeskData.AddAttribute(node, attr, user);
                                }
                                catch (Exception)
                                {
                                }
                            }

                            System.IO.Directory.Delete(htmPath + "_Images", true);
                        }
                    }
                    else
                        htm.addSpace();

                    htm.endTableData();
                    htm.startTableData(true, "33%");
                    // Right footer cell, from slot 6.
                    if (File.Exists(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_6R.txw"))
                    {
                        headerFooterTxtControl.Load(options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + "_HF" + (int)media + "_6R.txw", TXTextControl.StreamType.InternalFormat);

                        var htmFile = "" + ReportDeskCommon.UniqueID();
                        var htmPath = ReportDeskCommon.ToLongPathName(Path.GetTempPath()) + htmFile;

                        TXTextControl.SaveSettings sett = new TXTextControl.SaveSettings();
                        sett.DocumentBasePath = ReportDeskCommon.ToLongPathName(Path.GetTempPath());
                        sett.CssSaveMode = TXTextControl.CssSaveMode.Internal;

                        headerFooterTxtControl.Save(htmPath + ".htm", TXTextControl.StreamType.HTMLFormat, sett);

                        //Add tag to get around problem with HTML export from Text Control
                        string txtBuf = Encoding.ASCII.GetString(ReportDeskCommon.GetBinaryData(sett.SavedFile));
                        int baseHrefIdx = txtBuf.IndexOf("<base href=\"");
                        txtBuf = txtBuf.Insert(baseHrefIdx, "<!--");
                        txtBuf = txtBuf.Insert(txtBuf.IndexOf("\">", baseHrefIdx + 1) + 2, "-->");
                        txtBuf = txtBuf.Replace(htmFile + "_Images/", "[USER_SESSION_INDEX]" + htmFile + "_Images/");
                        File.Delete(sett.SavedFile);

                        htm.add(txtBuf);

                        if (System.IO.Directory.Exists(htmPath + "_Images"))
                        {
                            var imgFiles = System.IO.Directory.GetFiles(htmPath + "_Images", "*.png");

                            for (int i = 0; i < imgFiles.Length; i++)
                            {
                                try
                                {
                                    blob = new ReportDeskBlob(CATEGORY, ReportDeskBlob.MediaTypes.UncompressedBuffer, ReportDeskCommon.GetBinaryData(imgFiles[i]), 0);
                                    ReportDeskData.AddBlob(blob, user);
                                    attr = new ReportDeskAttribute(node, "Header Footer " + imageFileCnt, "Exec Header Footer Image", htmFile + "_Images\\" + System.IO.Path.GetFileName(imgFiles[i]), blob.BlobID);
                                    imageFileCnt++;

                                    ReportDeskData.AddAttribute(node, attr, user);
                                }
                                catch (Exception)
                                {
                                }
                            }

                            System.IO.Directory.Delete(htmPath + "_Images", true);
                        }
                    }
                    else
                        htm.addSpace();

                    htm.endTableData();
                    htm.endTableRow();
                    htm.endTable();

                    // Stores the footer table as UTF-8, the same way as the header.
                    blob = new ReportDeskBlob(Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, Encoding.UTF8.GetBytes(htm.ToString()), 0);
                    ReportDeskData.AddBlob(blob, user);
                    attr = new ReportDeskAttribute(node, "Sheet Footer", "Footer HTML for sheet", "", blob.BlobID);
                    ReportDeskData.AddAttribute(node, attr, user);

                    // The total covers images from all six slots, since the counter is shared.
                    // This attribute is written only inside the footer block, so it is absent when
                    // footers are not published.
                    attr = new ReportDeskAttribute(node, "Header Footer Image Count", "Header Footer Image Count", "", imageFileCnt);
                    ReportDeskData.AddAttribute(node, attr, user);
                }

                // This is not part of the original plan, so we need to initialize this ugly form back down
                headerFooterTxtControl = null;
                // Closing and disposing the hidden form also disposes the text control it hosts.
                // This is why the control must not be used after this point.
                frmTxt.Close();
                frmTxt.Dispose();

                // A result built with no exception signals success to the caller.
                res = new ReportDeskResult();
            }
            catch (Exception err)
            {
                // Any exception not caught by the per-image handlers lands here, including a
                // failed load, a missing base tag or a failed temp-file operation. It is returned
                // to the caller rather than rethrown.
                res = new ReportDeskResult(err);
            }

            // This is the only exit point, so callers always get a result object and never an
            // exception from this method.
            return res;
        }
    }
}

/*
 * Reads the binary archive index of an executive workbook, publishes cube worksheets as HTML
 * pages, and connects the document to alert scheduling and new-document creation.
 * ArchiveFileStructure reads a header and then a run of ArchiveFileItemStructure records, and both
 * use ReadArchiveLength for every length-prefixed ASCII string. PublishCube copies a sheet's two
 * cube files out of the zip into a temp folder, converts them to a spread file and then to HTML.
 * It stores each page and its images as blobs and attributes on the node. Staging a workbook runs
 * in a fixed order: publish_SaveWorkbookToTempDirectory picks _tempDirectory and writes the blob,
 * then publish_ExtractWorkbookTempDirectory unpacks it in place. The alert members build menus and
 * tasks whose extract mode is 0 for primary worksheets or 1 for a drill path.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Text;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using Agora.Common.Alert.Tasks;
using Agora.Common.Base;
using Agora.Engine;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Executive.Forms;
using Agora.ReportDesk.Documents.Alert;
using Agora.ReportDesk.Documents.Executive.Publishing;
using Agora.ReportDesk.Documents.Executive.Debug;
using LsCubeToSpread;
using LsSpreadToHTML;
using Xceed.FileSystem;
using Xceed.Zip;

namespace Agora.ReportDesk.Documents.Executive
{
  public partial class ReportDeskExecutiveDocument : ReportDeskBaseDocument, ReportDeskSettingsHandler
  {
    #region Structures

    /// <summary>
    /// Used to identify the ice file format for exec management
    /// </summary>
    private partial struct AtomFileHeaderStructure
    { 
      public string Code;
      public float Version;
      public short Category;
      public int Count;
      public bool EOF;
    }

    /// <summary>
    /// One archive entry. readFromBinaryReader fills the fields in declaration order, so that order
    /// matches the order of values in the stream.
    /// </summary>
    public struct ArchiveFileItemStructure
    {
      public double Version;
      public short Category;
      public string SID;
      public string Code;
      public bool Default; //are we visble by default
      public string Description;
      public string Comments;
      public DateTime DateTime;
      public string CreatedBy;
      public DateTime CreatedDate;
      public string ModifiedBy;
      public DateTime ModifiedDate;
      public bool PrivateAccessOnly;
      public bool Locked;
      public bool ViewHistoryExclude;             //DOnt show us in the view history
      public string SessionStateBuffer;            //A linked list structure that identifies the archive location in a session. structure will be used for P,L & C, its just a string.collection but we will be specific which its used with

      /// <summary>
      /// readFromBinaryReader always allocates exactly 11 entries here and in SecurityViewReserved.
      /// No count is stored in the stream.
      /// </summary>
      public int[] SecurityViewAccess;            //access privilidge for the document being viewed as.
      public int[] SecurityViewReserved;         //reserved for future security policies incase need to expand on the decisions
      public double FileSize;                    //file size of the vision exec 
      public string Password;                    //the password for this archive - can be blank
      public bool Res1;
      public bool Res2;
      public bool Res3;
      public bool Res4;
      public string Reserved1;                 //general use varilable
      public string Reserved2;                 //general use varilable
      public string Reserved3;                 //general use varilable
      public int Reserved4;                 //general use varilable
      public int Reserved5;                 //general use varilable
      public DateTime Reserved6;                 //general use varilable
      public bool Reserved7;                   //general use varilable
      public bool Reserved8;                   //general use varilable
      public string[] Reserved9;                //general use varilable


      public bool Reserved10;                  //general use varilable
      
      public bool Reserved11;                   //general use varilable
     
      public DateTime Reserved12;                //general use varilable
    
      /// <summary>
      /// Reads one entry from the reader's current position and leaves the reader just past it, so
      /// successive calls walk a run of entries. Booleans are Int16 values where any nonzero value
      /// means true, dates are OLE Automation doubles, and strings are a ReadArchiveLength prefix
      /// followed by that many ASCII bytes. A short stream or a bad length throws and abandons the
      /// whole read.
      /// </summary>
      public void readFromBinaryReader(System.IO.BinaryReader br)
      {
        int len = 0;

        this.Version = br.ReadDouble();
        this.Category = br.ReadInt16();

        // Example: a prefix of 3 followed by three bytes gives a three-character SID. ASCII
        // decoding turns any byte above 127 into '?'.
        len = ReadArchiveLength(br);   this.SID = ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));
        len = ReadArchiveLength(br);   this.Code = ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));
        this.Default = (br.ReadInt16() == 0 ? false : true);
        len = ReadArchiveLength(br);   this.Description = ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));
        len = ReadArchiveLength(br);   this.Comments = ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));
        // FromOADate throws when the stored double is outside its accepted range, which aborts the
        // entry.
        this.DateTime = DateTime.FromOADate(br.ReadDouble());
        len = ReadArchiveLength(br);   this.CreatedBy = ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));
        this.CreatedDate = DateTime.FromOADate(br.ReadDouble());
        len = ReadArchiveLength(br);   this.ModifiedBy = ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));
        this.ModifiedDate = DateTime.FromOADate(br.ReadDouble());
        this.PrivateAccessOnly = (br.ReadInt16() == 0 ? false : true);
        this.Locked = (br.ReadInt16() == 0 ? false : true);
        this.ViewHistoryExclude = (br.ReadInt16() == 0 ? false : true);

        len = ReadArchiveLength(br);   this.SessionStateBuffer = ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));

        // These are fixed-size blocks: 11 Int32 values for access, then 11 reserved ones, which is
        // 88 bytes in all.
        this.SecurityViewAccess = new int[11];
        for (int i = 0; i < 11; i++) this.SecurityViewAccess[i] = br.ReadInt32();
        this.SecurityViewReserved = new int[11];
        for (int i = 0; i < 11; i++) this.SecurityViewReserved[i] = br.ReadInt32();

        this.FileSize = br.ReadDouble();
        len = ReadArchiveLength(br);   this.Password = ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));
        this.Res1 = (br.ReadInt16() == 0 ? false : true);
        this.Res2 = (br.ReadInt16() == 0 ? false : true);
        this.Res3 = (br.ReadInt16() == 0 ? false : true);
        this.Res4 = (br.ReadInt16() == 0 ? false : true);
        len = ReadArchiveLength(br);   this.Reserved1 = ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));
        len = ReadArchiveLength(br);   this.Reserved2 = ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));
        len = ReadArchiveLength(br);   this.Reserved3 = ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));
        this.Reserved4 = br.ReadInt32();
        this.Reserved5 = br.ReadInt32();
        this.Reserved6 = DateTime.FromOADate(br.ReadDouble());
        this.Reserved7 = (br.ReadInt16() == 0 ? false : true);
        this.Reserved8 = (br.ReadInt16() == 0 ? false : true);

        // Entries carry 11 reserved strings, while the trailing block of ArchiveFileStructure
        // carries 21, so the two readers are not interchangeable.
        this.Reserved9 = new string[11];
        for (int i = 0; i < 11; i++)
        { 
          len = ReadArchiveLength(br);
          this.Reserved9[i] = ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));
        }

        this.Reserved10 = (br.ReadInt16() == 0 ? false : true);
        this.Reserved11 = (br.ReadInt16() == 0 ? false : true);
        this.Reserved12 = DateTime.FromOADate(br.ReadDouble());

      }
    }

    /// <summary>
    /// The archive index: item counts and the current ID, the entry records, then a trailing
    /// reserved block.
    /// </summary>
    public struct ArchiveFileStructure
    {
      public int Count;                          //count of items
      /// <summary>
      /// Read as stored and never checked against Count or against the entries.
      /// </summary>
      public int Current;                        //current archive ID
      public ArchiveFileItemStructure[] item;

      public string Reserved1;                 //general use varilable
      public string Reserved2;                 //general use varilable
      public string Reserved3;                 //general use varilable
      public int Reserved4;                 //general use varilable
      public int Reserved5;                 //general use varilable
      public DateTime Reserved6;                 //general use varilable
      public bool Reserved7;                   //general use varilable
      public bool Reserved8;                   //general use varilable
      public string[] Reserved9;               //general use varilable

      /// <summary>
      /// Matching is by exact, case-sensitive SID. It returns the first match, or -1 when none is
      /// found. Any slot whose SID is null is skipped.
      /// </summary>
      public int findArchive(string ArchiveID)
      {
        // Depends on item having been allocated, as readFromBinaryReader does. It scans the whole
        // array rather than Count, which gives the same bound because the array is sized to Count.
        for (int i = 0; i < this.item.Length; i++)
        {
          if (this.item[i].SID != null && this.item[i].SID.Equals(ArchiveID)) return i;
        }
       
        return -1;
      }

      /// <summary>
      /// The stream holds Count and Current, a two-byte field, the curpos and endpos integers,
      /// possibly one leading entry, curpos - 1 entry records and then the reserved block. Every
      /// record is read even when it is discarded, so the reader stays aligned for the strings that
      /// follow.
      /// </summary>
      public void readFromBinaryReader(System.IO.BinaryReader br)
      {
        int len = 0;

        this.Count = br.ReadInt32();
        this.Current = br.ReadInt32();
        // Rejects a negative count. On a seekable stream it also rejects a count larger than the
        // bytes still unread, before the array is allocated. Example: 1000 bytes remain and Count
        // is 5000, so InvalidDataException is thrown. Non-seekable streams get only the sign
        // check.
        if (this.Count < 0 || (br.BaseStream.CanSeek && this.Count > br.BaseStream.Length - br.BaseStream.Position))
          throw new InvalidDataException("Invalid archive item count");
        this.item = new ArchiveFileItemStructure[this.Count];

        int reserv = br.ReadInt16();
        // These two integers decide how many entry records follow. They are separate from Count,
        // which only sizes the kept array.
        int curpos = br.ReadInt32();
        int endpos = br.ReadInt32();
        // When curpos is greater than endpos, one entry is read and dropped before the main run.
        // Example: curpos 4 and endpos 2 skip one record.
        if (curpos - endpos > 0)
        {
          ArchiveFileItemStructure dontcare = new ArchiveFileItemStructure();
          dontcare.readFromBinaryReader(br);
        }

        int wlen = 0;
        // Reads curpos - 1 records and keeps the first Count of them, at indexes 0 upward. The
        // rest are read only to advance the stream. Example: Count 2 and curpos 5 read four
        // records, keep two and drop two. With Count 3 and curpos 2, one record is kept and
        // item[1] and item[2] stay default with null SIDs, which findArchive skips.
        for (int i = 0; i < curpos-1; i++) 
        {
          if (i < this.Count)
          {
            item[wlen] = new ArchiveFileItemStructure();
            item[wlen].readFromBinaryReader(br);
            wlen++;
          }
          else
          {
            ArchiveFileItemStructure dontcare = new ArchiveFileItemStructure();
            dontcare.readFromBinaryReader(br);
          }
        }


        // The trailing reserved block comes after the last entry record and uses the same string,
        // Int32, OA-date and Int16-boolean encodings as the entries.
        len = ReadArchiveLength(br); this.Reserved1 = ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));
        len = ReadArchiveLength(br); this.Reserved2 = ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));
        len = ReadArchiveLength(br); this.Reserved3 = ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));
        this.Reserved4 = br.ReadInt32();
        this.Reserved5 = br.ReadInt32();
        this.Reserved6 = System.DateTime.FromOADate(br.ReadDouble());
        this.Reserved7 = (br.ReadInt16() == 0 ? false : true);
        this.Reserved8 = (br.ReadInt16() == 0 ? false : true);

        this.Reserved9 = new string[21];
        for (int i = 0; i < 21; i++)
        {
          len = ReadArchiveLength(br);
          this.Reserved9[i] = ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));
        }

      }
    }

    /// <summary>
    /// Length prefix shared by every archive string. A UInt16 is read first, and the value 0xFFFF
    /// means the real length follows as an Int32. Example: a prefix of 12 gives 12. A prefix of
    /// 0xFFFF followed by 70000 gives 70000, so a string of 65535 or more bytes must use the
    /// escaped form. A negative length, or one longer than the unread bytes of a seekable stream,
    /// throws InvalidDataException.
    /// </summary>
    private static int ReadArchiveLength(System.IO.BinaryReader br)
    {
      int len = br.ReadUInt16();
      if (len == 0xFFFF) len = br.ReadInt32();
      if (len < 0 || (br.BaseStream.CanSeek && len > br.BaseStream.Length - br.BaseStream.Position))
        throw new InvalidDataException("Invalid archive string length");
      return len;
    }

    #endregion

    #region Publishing

    /// <summary>
    /// Publishes one cube sheet onto node. It makes sure both cube files exist under the temp
    /// extract folder, taking them from the zip when needed. It then converts them to a spread file
    /// and renders that to HTML pages stored as blobs and attributes, and saves page counts on the
    /// node. A missing cube file deletes the node only when isNewNode is true. Conversion failures
    /// return a result with a message, and thrown exceptions are wrapped in the result.
    /// </summary>
    private ReportDeskResult PublishCube(ReportDeskNode node, ReportDeskUser user,
      PublishingOptions options, Agora.ReportDesk.Documents.Executive.Publishing.PublishedSheet sheet, ZipArchive zFile, bool isNewNode)
    {
      // Output path for the cube conversion. The finally block deletes it on every exit, and
      // File.Delete does not throw when the file was never written.
      string tempFileOut = Path.GetTempFileName()+".ss6";

      try
      {
        // Example: SheetID "1.2" and archive SID "A7" give TempDirectory +
        // "Archive\AR_A7\Extract\X1_2.lcb". TempDirectory must end with a separator because the
        // parts are joined by concatenation.
        string cubeFilename  = options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + ".lcb";
        string cube2Filename = options.TempDirectory + "Archive\\AR_" + sheet.Archive.SID + "\\Extract\\X" + sheet.SheetID.Replace(".", "_") + ".lcb2";

        //Copy Cube Primary       
        if (File.Exists(cubeFilename) == false)
        {
            // Runs only when the file is not already on disk, so later sheets in the same temp
            // folder reuse earlier extractions. The zip entry is looked up under the Extract
            // folder with the same X-prefixed name.
            AbstractFile toExtract = zFile.RootFolder.GetFolder("Extract").GetFile("X" + sheet.SheetID.Replace(".", "_") + ".lcb");

            if (toExtract.Exists == true)
            {
                toExtract.CopyTo(new DiskFile(cubeFilename), true);
            }
            else
            {
                // A missing primary cube removes a node that was created for this publish. Either
                // way it returns the same no-argument result used by the normal exit.
                if (isNewNode == true) DeleteNode(node, user);
                return new ReportDeskResult();
            }
         }
         
         //Copy Cube Secondary
         if (File.Exists(cube2Filename) == false)
         {
             AbstractFile toExtract = zFile.RootFolder.GetFolder("Extract").GetFile("X" + sheet.SheetID.Replace(".", "_") + ".lcb2");

             if (toExtract.Exists == true)
             {
                 toExtract.CopyTo(new DiskFile(cube2Filename), true);
             }
             else
             {
                // Handles a missing secondary cube the same way as a missing primary cube.
                if (isNewNode == true) DeleteNode(node, user);
                return new ReportDeskResult();
             }
         }
                     
        
        //no query buffer, so nothing to do
        if (sheet.CubeQueryBuffer == "")
        {
          return new ReportDeskResult();
        }

        //we have valid package and cube file collection, 

        //Extract cube into spread
        LsCubeToSpread.LsCube2SprClass cubeToSprConv=new LsCubeToSpread.LsCube2SprClass(); 

        // The converters in this method signal failure by returning true, so a true result is
        // turned into an error result that carries the converter's own message.
        if (cubeToSprConv.convertCubeToSpread(cubeFilename, cube2Filename, tempFileOut, sheet.CubeQueryBuffer))
        {
          //Spread Convert Failed
          return new ReportDeskResult("Failed to convert cube to spread - " + cubeToSprConv.getErrorMessage());
        }
        else
        {
          cubeToSprConv = null;

          //verify temp file exists
          if (File.Exists(tempFileOut) == false)
          {
            return new ReportDeskResult("Failed To Convert Cube Into Spread 6.0 File");
          }

          //Load File To Generate Spread Presentation



          LsSpreadToHTML.LsSpr2HTMLClass converter =  new LsSpreadToHTML.LsSpr2HTMLClass();

          // Sets the file-name prefix for the generated output. Dots are removed here rather than
          // replaced with underscores. Example: NodeID 42, SID "A.7" and SheetID "1.2" give
          // "42_A7_12".
          converter.setNodeID(node.NodeID + "_" + sheet.Archive.SID.Replace(".", "") + "_" + sheet.SheetID.Replace(".", ""));          // String that represents the unque node key used as a filename prefix

          converter.setTempDir(options.TempDirectory);      //Directory that will be used for windows use i.e. "C:\\temp\\";
          converter.setHAlignment(1);        // -1 left, 0 center, 1 right
          converter.setVAlignment(0);        // -1 top, 0 middle, 1 bottom
          // The page counts read after buildPageBreaksForEntireSheet depend on these two break
          // sizes from the publishing options.
          converter.setRowPageBreak(options.RowsUntilPageBreak);      //the amount of rows allowed on a page before breaking
          converter.setColumnPageBreak(options.ColumnsUntilPageBreak);   //the amount of columns to allow before breaking to a new page

          //load spread
          if (converter.loadSpreadFile(tempFileOut))
          {
            return new ReportDeskResult("Failed To Load Cube Spread 6.0 File - "+converter.ErrorMessage);
          }

          //build page breaks using blocks of rows and columns
          converter.buildPageBreaksForEntireSheet();

          //set the header and footer view properties
          converter.setShowHeaders(true, true);

          //Update Node Version Information based off page information
          int rowPageCount = converter.getRowPageCount();
          // These counts choose the rendering path below and are saved on the node as Other and
          // Other2.
          int colPageCount = converter.getColumnPageCount();


          //Convert All Pages
          //cycle through and render each page

          short imageCount = 0;
          byte[] buffer = null;
          ReportDeskBlob blob = null;
          ReportDeskAttribute attrib = null;
          string imageFilename = "";

          //on multiple page reports we need to use a nested loop
          if (rowPageCount > 1 || colPageCount > 1)
          {
            // Pages are 1-based, with rows in the outer loop and columns in the inner loop.
            // Example: 2 row pages and 3 column pages give six HTML blobs named "Page (1,1)"
            // through "Page (2,3)". In this path node.BlobID is not changed, so each page is
            // reachable only through its attribute.
            for (int y = 1; y <= rowPageCount; y++)
            {
              for (int x = 1; x <= colPageCount; x++)
              {
                //Convert Spread Into HTML        
                if (converter.convertSpreadPageToHTML(y, x))
                {
                  return new ReportDeskResult("Failed To Convert Spread Worksheet Page (" + y + "," + x + ") Into HTML - " + converter.ErrorMessage);
                }

                //Get Image Count
                imageCount = converter.getImageCount();

                //Store Render Hmtl Page
                buffer = ASCIIEncoding.UTF8.GetBytes(converter.getResultHTMLBuffer());

                // The HTML is stored as UTF-8 bytes, and the blob also records how many images the
                // page references.
                blob = new ReportDeskBlob(base.Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, buffer, imageCount);
                ReportDeskData.AddBlob(blob, user);
                attrib = new ReportDeskAttribute(node, "Page (" + y + "," + x + ")", "Rendered Html Page", "", blob.BlobID);
                ReportDeskData.AddAttribute(node, attrib, user);

                //Attach All Images To Node (So they are availble to all)
                for (short iterator = 1; iterator <= imageCount; iterator++)
                {
                  // Image indexes start at 1. Each image file is stored as a blob read from its
                  // path, and the attribute keeps only the bare file name.
                  imageFilename = converter.getImageFilename(iterator);
                  blob = ReportDeskData.AddBlob(base.Category, imageFilename, 0, ReportDeskBlob.MediaTypes.UncompressedFile, user);
                  attrib = new ReportDeskAttribute(node, "Page (" + y + "," + x + ") Image " + iterator, "Jpeg image for published html worksheet", Path.GetFileName(imageFilename), blob.BlobID);
                  ReportDeskData.AddAttribute(node, attrib, user);
                }
              }
            }
          }
          else //we have a simple 1 page report, just do it!
          {
            // A single-page sheet is rendered in one call, and its HTML becomes the node's own
            // blob rather than an attribute.
            if (converter.convertSpreadToHTML())
            {
              return new ReportDeskResult("Failed To Convert Spread Worksheet Into HTML - " + converter.ErrorMessage);
            }

            //Get Image Count
            imageCount = converter.getImageCount();

            //Store Render Hmtl Page
            buffer = ASCIIEncoding.UTF8.GetBytes(converter.getResultHTMLBuffer());
            blob = new ReportDeskBlob(base.Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, buffer, imageCount);
            ReportDeskData.AddBlob(blob, user);
            // This replaces the node's blob reference. The change is saved by the UpdateNode call
            // below.
            node.BlobID = blob.BlobID;

            //Attach All Images To Node (So they are availble to all)
            for (short iterator = 1; iterator <= imageCount; iterator++)
            {
              imageFilename = converter.getImageFilename(iterator);
              // Image attributes use "Page (1,1)" in their names, the same as the first page of
              // the multi-page path.
              blob = ReportDeskData.AddBlob(base.Category, imageFilename, 0, ReportDeskBlob.MediaTypes.UncompressedFile, user);
              attrib = new ReportDeskAttribute(node, "Page (1,1) Image " + iterator, "Jpeg image for published html worksheet", Path.GetFileName(imageFilename), blob.BlobID);
              ReportDeskData.AddAttribute(node, attrib, user);
            }
          }           
        //apply version information and other data as available
        node.Other = rowPageCount;
        node.Other2 = colPageCount;
        node.Link2ID = this._relativeMountPoint;
        ReportDeskData.UpdateNode(node, user);

          //Header and Footer Appling & Publishing
          if (options.PublishFooters == true || options.PublishHeaders == true)
          {
            PublishHeadersAndFooters(node, user, options, sheet, zFile, VisionExecSheetMedia.Cube);
          }

          return new ReportDeskResult();
        }
      }
      catch (Exception exec)
      {
        // Any exception, including failures from the data layer after some blobs were already
        // added, is turned into a result. The finally block still removes the temp spread file.
        return new ReportDeskResult(exec);
      }
      finally
      {
        File.Delete(tempFileOut);    //cleanup
      }
    }

    /// <summary>
    /// Pulls the node blob out to the temp location
    /// </summary>
    /// <param name="node"></param>
    /// <param name="user"></param>
    /// <returns></returns>
    private ReportDeskResult publish_SaveWorkbookToTempDirectory(ReportDeskNode node, ReportDeskUser user)
    {
      // Must run before publish_ExtractWorkbookTempDirectory, which reads from the _tempDirectory
      // set here.
      try
      {
        //Default Folder
        //Create Publish Directory If Needed
        _tempDirectory = Environment.ExpandEnvironmentVariables("%TEMP%\\VPublish_" + ReportDeskCommon.GenerateRandomNumberBetween(100000, 1000000) + "\\");
        
        if(node.BlobID == 0)
        {
          return new ReportDeskResult("Node To Be Published Does Not Have A Blob Associated With It"); 
        }

        //Define New Temp Directory
        Directory.CreateDirectory(_tempDirectory);

        //Store Worbook To Disk 
        ReportDeskData.SaveFile(ReportDeskData.GetBlob(node.BlobID, node.Category, user), _tempDirectory + node.Title, true);

        return ReportDeskResult.SuccessResult;
      }
      catch (Exception exec)
      {
        // Errors come back as message and stack trace rather than as the exception object, unlike
        // PublishCube.
        return new ReportDeskResult(exec.Message, exec.StackTrace);
      }
    }

    /// <summary>
    /// Extracts the workbook fiels from the vision workbook into the celared temp directory
    /// </summary>
    /// <param name="node"></param>
    /// <param name="user"></param>
    /// <returns></returns>
    private ReportDeskResult publish_ExtractWorkbookTempDirectory(ReportDeskNode node, ReportDeskUser user, string password)
    {

      // Works on the file written by publish_SaveWorkbookToTempDirectory and unpacks it into the
      // same folder. The password is passed through to UncompressFile.
      try
      {
        //Perform UnMangle, Cleanup Any Headers
        ReportDeskResult result = publish_UnMangleVisionWorkbook(_tempDirectory + node.Title);

        if (result.Success == false)
        {
          return result;
        }
        
        bool aborted = false;

        // Reports progress at step 3 with a translated message. The untranslated text is the
        // fallback.
        base.SetProgress(base.TranslateValue(new TranslationRequest("@DATA_UNZIP%").AddParameter("@VISION_EXEC_WK",true),"Unzipping Vision Executive Workbook"), 3);

        if (aborted == true)
        {
          return new ReportDeskResult("Aborted By User");
        }

        //Unzip Into Published Directory
        ReportDeskCommon.UncompressFile(_tempDirectory + node.Title,
           _tempDirectory,password,true,new string[]{"*"});

        // Reached after every entry matching "*" has been unpacked over the temp folder.
        return ReportDeskResult.SuccessResult;
      }
      catch (Exception exec)
      {
        return new ReportDeskResult(exec.Message, exec.StackTrace);
      }
      
    }

    #endregion



    public override bool GetSupportsDebugModes()
    {
      return true;
    }

    /// <summary>
    /// Builds a new debug form on each call and returns only its panel.
    /// </summary>
    public override System.Windows.Forms.Panel GetDebugModes()
    {
      return new frmDebug().GetDebugPanel();
    }

    /// <summary>
    /// This and the other alert support flags return true for every node and user.
    /// </summary>
    public override bool GetSupportsAlertIntergration(ReportDeskNode node, ReportDeskUser user)
    {
      return true;
    }

    public override bool GetSupportsAlertIntergrationDynamicMenu(ReportDeskNode node, ReportDeskUser user)
    {
      return true;
    }

    public override bool GetSupportsAlertIntergrationScheduling(ReportDeskNode node, ReportDeskUser user)
    {
      return true;
    }

    /// <summary>
    /// Shows the schedule builder. Cancel throws an Exception carrying the translated cancel
    /// message, so callers must expect an exception, not a null. The drill-path checkbox maps to
    /// extract mode 1 or 0. CreateAlertTask returns null when serialization fails, and that null is
    /// passed through.
    /// </summary>
    public override string GetAlertScheduleBuffer(ReportDeskNode node, ReportDeskUser user)
    {
      frmAlertScheduleTaskBuilder builder = new frmAlertScheduleTaskBuilder(this, node, user);

      if (builder.ShowDialog() == DialogResult.Cancel)
      {
        throw new Exception(base.FireRequestEngineTranslation("@PUBLISH_CANCEL").TranslatedValue);
      }

      return CreateAlertTask(node, user, builder.ExtractDrillPaths == true ? 1 : 0, builder.DrillPath, node.Title + " Task", builder.SaveLast, builder.ArchiveName);
    }

    public override bool GetSupportsAlertIntergrationTaskViewing(ReportDeskNode node, ReportDeskUser user)
    {
      return true;
    }

    /// <summary>
    /// Builds a two-level menu: "Re-Extract" holds "Extract Primary Worksheets" and, when drill
    /// paths are stored, a "Drill Paths" item. Each drill path under it is keyed "DP_" plus its
    /// MacroID, for example "DP_7". Any error while loading drill paths is swallowed, so the
    /// primary entry is always offered.
    /// </summary>
    public override List<AlertMenuItem> GetAlertIntergrationDynamicMenu(ReportDeskNode node, ReportDeskUser user)
    {
      List<AlertMenuItem> menu = new List<AlertMenuItem>();

      //build list from stored drill paths
      AlertMenuItem reextract = new AlertMenuItem("Re-Extract");
      reextract.Title = "Re-Extract";
      menu.Add(reextract);

      //always add the primary worksheets
      AlertMenuItem reprimary = new AlertMenuItem("Extract Primary Worksheets");
      reprimary.Title = "Primary Worksheets";
      reextract.Add(reprimary);

      try
      {
        //Add Avaiable Drill Path Options
        ExecDrillPathStorage drillPath = GetStoredDrillPaths(node, user);

        if(drillPath.DrillPaths.Count > 0)
        {
          reprimary = new AlertMenuItem("Drill Paths");
          reprimary.Title = "Drill Path";
          reextract.Add(reprimary);

          AlertMenuItem currentpath = null;
          for (int i = 0; i < drillPath.DrillPaths.Count; i++)
          {
            currentpath = new AlertMenuItem("DP_"+drillPath.DrillPaths[i].MacroID);
            currentpath.Title = drillPath.DrillPaths[i].Name;
            reprimary.Add(currentpath);
          }

        }
      }
      catch (Exception) { }

      return menu;
    }


    /// <summary>
    /// Turns a clicked menu key into a one-process task. Its ID comes from UniqueID and both owner
    /// fields are the current user. Cancelling the builder throws the translated cancel message
    /// instead of returning a task.
    /// </summary>
    public override Alert_Task HandleAlertIntergrationMenuClick(ReportDeskNode node, ReportDeskUser user, AlertMenuItem menuItem, AlertIntergrationOptions options)
    {

      Alert_Task task = new Alert_Task((double) ReportDeskCommon.UniqueID(), user.UserName, user.UserName, "");
      task.Description = node.Title + " NetEnteprise Publish Task";
      Alert_Task_Executive publish = new Alert_Task_Executive();
      task.Processes.AddNew(publish);

      publish.IsReportDesk = true;
      publish.ReportDeskNodeID = "" + node.NodeID;
      publish.ReportDeskPath = node.Title;
      publish.PublishEnabled = true;

      publish.ExtractEnabled = true;
      publish.ExtractArchive = true;

      // Only the primary key and "DP_" keys are accepted. The parent keys "Re-Extract" and "Drill
      // Paths" reach the throw. Example: "DP_7" sets mode 1 and ExtractPath "7", because
      // Substring(3) strips the prefix.
      switch (menuItem.Key)
      {
        case "Extract Primary Worksheets":
          publish.ExtractMode = 0;
          break;
        default:
          if (menuItem.Key.StartsWith("DP_"))
          {
            publish.ExtractMode = 1;
            publish.ExtractPath = menuItem.Key.Substring(3);
          }
          else
          {
            throw new Exception("Not Supported");
          }
          break;
      }

            //Notify The User Of The Intention / Show Options
      frmAlertScheduleTaskBuilder builder = new frmAlertScheduleTaskBuilder(publish.ExtractMode == 0 ? null : menuItem.Title, this, node, user);

      if (builder.ShowDialog() == DialogResult.Cancel)
      {
        throw new Exception(base.FireRequestEngineTranslation("@PUBLISH_CANCEL").TranslatedValue);
      }

      //add to task
      publish.ExtractArchiveLastSaved = builder.SaveLast;
      publish.ExtractArchiveSaveName = builder.ArchiveName;

      return task;
    }

    /// <summary>
    /// Asks the alert server at options.Server and options.Port for tasks on server 0 that are
    /// either dependent-task 1 or created by this user, and whose conditions contain this node ID.
    /// The reply is read as a stream of code and value pairs.
    /// </summary>
    public override List<AlertTaskItem> GetAlertIntergrationTaskList(ReportDeskNode node, ReportDeskUser user, AlertIntergrationOptions options)
    {
      //Query the server for a list of tasks related to this node
      List<AlertTaskItem> list = new List<AlertTaskItem>();

      Agora.Common.Alert.AlertRequest alertRequest = new Agora.Common.Alert.AlertRequest(Agora.Common.Alert.RequestTypes.RequestQuery);
      alertRequest.ComputerName = options.Server;
      alertRequest.Port = options.Port;
      // Single quotes in the user name are doubled before being placed in the query, so "a'b"
      // becomes "a''b", and a null name becomes empty. The * characters are wildcards in the LIKE
      // pattern around the node marker.
      string query = "Select TaskID, Description From SchedTask Where ServerID = 0 And (DepTaskID =1 Or CreatedBy = '"+(user.UserName ?? "").Replace("'", "''")+"') AND Conditions LIKE '*Exec Report Desk Node:8=" + node.NodeID + "\r\n*'";

      alertRequest.Add("Request Task List Specific",query);

      string buf = Agora.Common.Alert.Common.SendRequest(alertRequest);

      Agora.Engine.csScript script = new Agora.Engine.csScript();
      bool isError = true;
      script.Start(ref buf, ref isError);  //process stream for errors         
      
      AlertTaskItem taskitem = null;
      // A "TaskID" code starts a new item and the next "Description" code completes it and adds it
      // to the list. Example: TaskID 5 followed by Description "Daily" adds one item. A TaskID
      // with no Description after it is not added.
      while(!script.EOF())
      {
        switch(script.Code)
        {
          case "TaskID":
            taskitem = new AlertTaskItem();
            taskitem.TaskID = (int)script.Value;
            break;
          case "Description":
            taskitem.Description = (string)script.Value;
            list.Add(taskitem);
            break;
        }

        script.MoveNext();
      }

      return list;
    }

    /// <summary>
    /// Create's a task for publish
    /// </summary>
    /// <param name="extractMode">1 To Publish Drill Paths, 0 To Extract Primary Worksheets</param>
    /// <param name="drillPath">Specific Drill Path To Publish, blank to extract all paths</param>
    /// <param name="title">Title For Task</param>
    /// <returns>A serilaized Task Schedule To Send To The AlertServer</returns>
    private string CreateAlertTask(ReportDeskNode node, ReportDeskUser user,int extractMode, string drillPath, string title, bool saveLast, string archiveName)
    {
      // Wraps one Alert_Task_Executive process in an Alert_Task on server 0 that other users may
      // access, and returns its serialized send buffer. Any exception during the build returns
      // null instead.
      try
      {
        Agora.Common.Alert.Tasks.Alert_Task_Executive task = new Agora.Common.Alert.Tasks.Alert_Task_Executive();
        task.IsReportDesk = true;
        task.Filename = node.Title;
        task.ReportDeskNodeID = "" + node.NodeID;
        task.ReportDeskPath = node.Title;

        task.PublishEnabled = true;

        task.ExtractMode = extractMode;
        task.ExtractEnabled = true;
        task.ExtractPath = drillPath;

        task.ExtractArchiveLastSaved = saveLast;
        task.ExtractArchiveSaveName = archiveName;

        Agora.Common.Alert.Tasks.Alert_Task newtask = new Alert_Task((double) ReportDeskCommon.UniqueID(), user.UserName, user.UserName, "");
        newtask.AllowOtherUserAccess = true;
        newtask.CreatedBy = user.UserName;
        newtask.Description = title;
        newtask.ModifiedBy = user.UserName;
        newtask.ModifiedDate = DateTime.Now;
        newtask.ServerID = 0;
        newtask.Processes.AddNew(task);

        return newtask.Get_SendBuffer();
      }
      catch (Exception)
      {
        return null;
      }
    }

    public override string CreatableName
    {
      get { return "Executive Workbook"; }
    }

    public override string CreatedFileExtension
    {
      get { return FILEEXTENSION; }
    }

    public override System.Drawing.Image CreateIcon
    {
      get 
      {
        // Loads the embedded icon and takes its 32-pixel XP image as a new bitmap on every access.
        Agora.Common.Base.CommonIconManager iconMgr = new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Workbook Closed.ico"));
        return iconMgr.FindIcon(CommonIconStyle.Xp32).ToBitmap(); 
      }
    }

    public override bool IsCreatable
    {
      get { return true; }
    }

    public override bool LaunchAfterCreate
    {
      get { return true; }
    }

    /// <summary>
    /// Copies the embedded template one byte at a time into memory, stores it as a
    /// compressed-buffer blob, and adds a node whose title and code are both the given title. The
    /// node and blob are saved in one AddNodeAndBlob call.
    /// </summary>
    public override ReportDeskNode CreateNew(string title, int parentNodeID, ReportDeskUser user)
    {
      MemoryStream memStream = new MemoryStream();

      Stream temp = this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Files.New.ice");
      int tempch = temp.ReadByte();

      // An empty template resource is rejected before anything is written to the data store.
      if (tempch == -1)
      {
        throw new Exception("Invalid Stored New Executive Document");
      }

      while (tempch != -1)
      {
        memStream.WriteByte((byte)tempch);
        tempch = temp.ReadByte();
      }

      ReportDeskBlob blob = new ReportDeskBlob(CATEGORY, ReportDeskBlob.MediaTypes.CompressedBuffer, memStream.ToArray(), 0);
      ReportDeskNode node = new ReportDeskNode(CATEGORY, parentNodeID, 0, 0);
      node.Title = title;
      node.Code = title;
      ReportDeskData.AddNodeAndBlob(node, blob, user);
      return node;
    }

    public override string NewFileName
    {
      get { return "New Report"; }
    }

    #region Settings Events

    /// <summary>
    /// Both accessors are synchronized on this instance, so concurrent subscribe and unsubscribe
    /// calls cannot lose updates to _settingsChangedHandler.
    /// </summary>
    public event SettingsChangedHandler SettingsChanged
    {
      [MethodImpl(MethodImplOptions.Synchronized)]
      add { _settingsChangedHandler += value; }
      [MethodImpl(MethodImplOptions.Synchronized)]
      remove { _settingsChangedHandler -= value; }
    }

    #endregion





  }
}

using System;
using System.Collections;
using System.IO;
using ICSharpCode.SharpZipLib.Checksum;	
using ICSharpCode.SharpZipLib.Zip;	

namespace LansaRio.Common.Util.Io
{
	/// <summary>
	/// A utility class for processing zip files.
	/// </summary>
	public class ZipUtil
	{

		/// <summary>
		/// Extracts entries within a temp directory.
		/// </summary>
		/// <param name="zipFilePath">The zip file.</param>
		/// <param name="entryNames">The names of the entries.</param>
		/// <returns>A collection of the path to extracted entries.</returns>
		public static IList ExctractZipFileEntries(string zipFilePath, string extractDirPath, 
				string[] entryNames)
		{
			IList temporaryFiles = new ArrayList();			
			// The zip is opened and scanned once per name, so a large list re-reads the archive
			// many times.
			foreach(string entryName in entryNames)
			{												
				string temporaryFile = ExtractFileEntry(zipFilePath, extractDirPath, entryName);
				temporaryFiles.Add(temporaryFile);
			}
			return temporaryFiles;		
		}
		
		/// <summary>
		/// Extracts an entry within a given directory.
		/// </summary>
		/// <remmarks>The entirity of the entry will be loaded into memory!</remmarks>
		/// <param name="zipFilePath">The zip file (directory structures will be preserved!</param>
		/// <param name="extractDirPath">The directory to extract to.</param>
		/// <param name="entryName">The name of the entry.</param>
		/// <returns>A path to extracted entry.</returns>
		public static string ExtractFileEntry(string zipFilePath, string extractDirPath, 
				string entryName)
		{				
			// GetStream returns null when no entry matches, which is turned into
			// NoZipEntryFoundException here.
			Stream entryFileStream = GetStream(zipFilePath, entryName);
			if (entryFileStream == null)
			{
				throw new NoZipEntryFoundException(entryName, zipFilePath);
			}
			try
			{
				string name = Path.GetFileName(entryName);
				string dir = Path.GetDirectoryName(entryName);
				string extractDir = null;
				// Entries without a folder part go straight into the target directory.
				if ((dir != null) && (dir.Trim().Length > 0))
				{
					extractDir = Path.Combine(extractDirPath, dir);
				}
				else
				{
					extractDir = extractDirPath;
				}
				string tempFile = Path.Combine(extractDir, name);
				// This check runs before any directory or file is created, so an entry name that
				// climbs out, for example with "..", fails before anything is written.
				CheckInsideDirectory(extractDirPath, tempFile, zipFilePath, entryName);
				Directory.CreateDirectory(extractDir);
				Stream outputStream = new FileStream(tempFile, FileMode.Create);
				try
				{
					CopyStream(entryFileStream, outputStream);
				}
				catch(Exception e)
				{
					// Copy failures are wrapped together with the entry and archive names; the
					// output file is still closed by the finally block.
					throw new ExtractZipEntryException(entryName, zipFilePath, e.ToString());
				}
				finally
				{
					outputStream.Close();
				}
				return tempFile;
			}
			catch(IOException ioe)
			{
				throw new ExtractZipEntryException(entryName, zipFilePath, ioe.ToString());
			}
			finally
			{
				// Closing this stream closes the whole ZipInputStream that GetStream opened.
				entryFileStream.Close();
			}
		}
		
		/// <summary>
		/// Extracts all entries within ta zip file to a output directory.
		/// </summary>
		/// <param name="zipFilePath">The zip file path.</param>
		/// <param name="outputPath">The output PAth.</param>
		/// <param name="extractDirectory">Directory entries will be extracted.</param>
		/// <returns>The paths to all extracted files.</returns>
		public static IList ExtractZipFile(string zipFilePath, string outputPath, 
				bool extractDirectory)
		{					
			IList entryPaths = new ArrayList(); 
			ZipInputStream s = new ICSharpCode.SharpZipLib.Zip.ZipInputStream(
					File.OpenRead(zipFilePath));					
			
			ZipEntry theEntry = null;
			try
			{
				while ((theEntry = s.GetNextEntry()) != null)
				{     											
					if (!theEntry.IsDirectory)
					{
						// Each file entry re-opens the archive through ExtractFileEntry rather
						// than reading from s.
						string entryPath = ExtractFileEntry(zipFilePath, outputPath, theEntry.Name); 
						entryPaths.Add(entryPath);
					}
					else if (extractDirectory)
					{
						string extractDir = null;
						// An entry name made only of blanks maps to the output root itself and
						// skips the path check.
						if (theEntry.Name.Trim().Length > 0)
						{
							extractDir = Path.Combine(outputPath, theEntry.Name);
							CheckInsideDirectory(outputPath, extractDir, zipFilePath, theEntry.Name);
						}
						else
						{
							extractDir = outputPath;
						}
						Directory.CreateDirectory(extractDir);
					}		
					s.CloseEntry(); 
				}				
			}
			finally
			{
				s.Close();
			}
			return entryPaths;
		}

		/// <summary>
		/// Creats zip file entries for a zip file.
		/// </summary>
		/// <param name="content">The content of the file.</param>
		/// <param name="entryName">The entry name.</param>
		/// <returns></returns>
		public static ZipEntryBytes CreateZipEntry(string contents, string entryName)
		{
			// Size and CRC are set on the entry in advance from the UTF-8 bytes, so they must
			// match exactly what is later written for this entry.
			Crc32 zipCrc = new Crc32();
			byte [] bytes = System.Text.Encoding.UTF8.GetBytes(contents);
			ZipEntry zipEntry = new ZipEntry (entryName);
			zipEntry.Size                = bytes.Length;
			zipCrc.Reset();
			zipCrc.Update(bytes);
			zipEntry.Crc = zipCrc.Value;
			
			return new ZipEntryBytes (bytes, zipEntry);
		}

		/// <summary>
		/// Creates a Zip file from Entry bytes.
		/// </summary>
		/// <param name="zipFilePath">The outputted zip file.</param>
		/// <param name="zipEntryBytes">The bytes that form the entries.</param>		
		public static void CreateZipFile(string zipFilePath, ICollection zipEntryBytes)
		{
			ZipOutputStream zipOut = null;
			try
			{
				// FileMode.Create overwrites any existing file at this path.
				zipOut = new ZipOutputStream (new FileStream (zipFilePath, FileMode.Create)); 
				foreach (ZipEntryBytes entryBytes in zipEntryBytes)
				{
					byte [] bytes = entryBytes.Bytes;			
					zipOut.PutNextEntry (entryBytes.ZipEntry);				
					zipOut.Write(bytes, 0, bytes.Length);
				}
			}
			finally
			{
				if (zipOut !=null)
				{					
					zipOut.Close();
				}
			}
		}	
		
		/// <summary>
		/// Updates the zip file with the given files. If a file already exists in the zip file
		/// it will not be replaced...if the file does not exist...it will be added.
		/// </summary>
		/// <param name="zipFilePath">The zip file path.</param>
		/// <param name="newFiles">The files to add.</param>
		/// <param name="fileOffSetPath">The common path that will be removed from the file paths when added to the zip.</param>
		/// <returns>The new/altered zip file/</returns>
		public static ZipFile UpdateZipFile(string zipFilePath, string [] newFiles, 
				string fileOffSetPath)
		{			
			string path = zipFilePath;
			if (newFiles != null)
			{
				// The new archive is built in a temporary file and copied over the target
				// afterwards, so the old zip can still be read while the new one is written.
				string temporaryZipPath = Path.GetTempFileName();
				ZipOutputStream newZipOutputStream = new ZipOutputStream (new FileStream (temporaryZipPath, FileMode.Create)); 	
				try
				{	
					FileInfo fileInfo = new FileInfo(zipFilePath);
					if (fileInfo.Exists)
					{
						ZipFile oldZip = new ZipFile(zipFilePath);
						// Existing entries are copied first; an added file with an existing name
						// becomes a second entry with the same name rather than replacing the
						// first.
						CopyEntries(oldZip, newZipOutputStream);
						oldZip.Close();
					}
					
					foreach (string newFilePath in newFiles)
					{													
						// With no offset given, the root of the first file fixes the offset for
						// every later file. For example, for C:\a\b.txt, the root C:\ is removed
						// and the entry is a\b.txt.
						if (fileOffSetPath == null) 
						{
							fileOffSetPath =Path.GetPathRoot(newFilePath);
						}
						// Every path must start with the offset, or Remove cuts off the wrong
						// characters or throws.
						ZipEntry newEntry = new ZipEntry(newFilePath.Remove(0, fileOffSetPath.Length));
						newEntry.CompressionMethod = CompressionMethod.Deflated;										
						newZipOutputStream.PutNextEntry(newEntry);
						try
						{
							System.IO.FileStream fs = new System.IO.FileStream(newFilePath, FileMode.Open, FileAccess.Read);
							try
							{
								CopyStream(fs, newZipOutputStream);
							}
							finally
							{
								fs.Close();
							}
						}
						finally
						{
							// CloseEntry runs even if opening the file fails, so the stream never
							// keeps a half-open entry.
							newZipOutputStream.CloseEntry();
						}
					}
				}
				finally
				{
					newZipOutputStream.Close();
				}				
				// The copy runs only after the output stream has been closed, so the temporary zip
				// is complete before it replaces the target.
				File.Copy(temporaryZipPath, path, true);				
				File.Delete(temporaryZipPath);
			}	
			return new ZipFile(path);
		}
		
		/// <summary>
		/// Updates the zip file with the given files...files to want to remove can also be specified.
		/// </summary>
		/// <param name="zipFilePath">The zip file path.</param>
		/// <param name="newFiles">The files to add.</param>
		/// <param name="removingEntries">The entried to remove.</param>
		/// <param name="fileOffSetPath">The common path that will be removed from the file paths when added to the zip.</param>
		/// <returns>The new/altered zip file/</returns>
		public static ZipFile UpdateZipFile(string zipFilePath, string [] newFiles, 
				string [] removingEntries, string fileOffSetPath)
		{			
			string path = zipFilePath;
			if (newFiles != null || removingEntries != null)
			{
				string temporaryZipPath = Path.GetTempFileName();
				ZipOutputStream newZipOutputStream = new ZipOutputStream (new FileStream (temporaryZipPath, FileMode.Create)); 	
				try
				{	
					FileInfo fileInfo = new FileInfo(zipFilePath);
					if (fileInfo.Exists)
					{	
						// Existing entries pass through a name filter; removingEntries must match
						// entry names exactly, case included.
						CopyEntriesWithFilter(zipFilePath, newZipOutputStream, removingEntries);
					}
					// Null newFiles is allowed here when only removals are requested.
					foreach (string newFilePath in (newFiles != null ? newFiles : new string[0]))
					{													
						if (fileOffSetPath == null) 
						{
							fileOffSetPath =Path.GetPathRoot(newFilePath);
						}
						ZipEntry newEntry = new ZipEntry(newFilePath.Remove(0, fileOffSetPath.Length));
						newEntry.CompressionMethod = CompressionMethod.Deflated;										
						newZipOutputStream.PutNextEntry(newEntry);
						try
						{
							System.IO.FileStream fs = new System.IO.FileStream(newFilePath, FileMode.Open, FileAccess.Read);
							try
							{
								CopyStream(fs, newZipOutputStream);
							}
							finally
							{
								fs.Close();
							}
						}
						finally
						{
							newZipOutputStream.CloseEntry();
						}
					}
				}
				finally
				{
					newZipOutputStream.Close();
				}				
				File.Copy(temporaryZipPath, path, true);				
				File.Delete(temporaryZipPath);
			}	
			return new ZipFile(path);
		}

	
		/// <summary>
		/// Creates a zip file with files named. 
		/// </summary>
		/// <param name="zipFilePath">The zip file path.</param>
		/// <param name="newFiles">The files to add.</param>
		/// <param name="fileOffSetPath">The common path that will be removed from the file paths when added to the zip.</param>
		/// <returns>The new/altered zip file/</returns>
		public static ZipFile CreateZipFile(string zipFilePath, string [] newFiles, 
				string fileOffSetPath)
		{			
			string path = zipFilePath;
			if (newFiles != null)
			{
				// Unlike the update methods, this writes straight to the target, so a failure
				// midway leaves a partial zip.
				using (ZipOutputStream newZipOutputStream = new ZipOutputStream (new FileStream (zipFilePath, FileMode.Create)))
				{								
					foreach (string newFilePath in newFiles)
					{													
						// As in UpdateZipFile, the first file's root becomes the offset for all
						// later files.
						if (fileOffSetPath == null) 
						{
							fileOffSetPath =Path.GetPathRoot(newFilePath);
						}
						// Every path must start with the offset, or Remove cuts off the wrong
						// characters or throws.
						ZipEntry newEntry = new ZipEntry(newFilePath.Remove(0, fileOffSetPath.Length));
						newEntry.CompressionMethod = CompressionMethod.Deflated;										
						newZipOutputStream.PutNextEntry(newEntry);
						try
						{
							using (System.IO.FileStream fs = new System.IO.FileStream(newFilePath, FileMode.Open, 
								FileAccess.Read))
							{
								CopyStream(fs, newZipOutputStream);
							}
						}
						finally
						{
							newZipOutputStream.CloseEntry();
						}
					}
				}
			}	
			return new ZipFile(path);
		}

		/// <summary>
		/// Copies entries from one zip to another
		/// </summary>
		public static void CopyEntries(ZipFile from, ZipOutputStream to)
		{		
			foreach(ZipEntry zipEntry in from)
			{															
				if (zipEntry != null)
				{
					Stream inputStream = from.GetInputStream(zipEntry);
					try
					{
						to.PutNextEntry(zipEntry);	
						try
						{
							CopyStream(inputStream,  to);
						}
						finally
						{
							to.CloseEntry();
						}
					}
					finally
					{
						inputStream.Close();
					}
				}
			}		
		}
		
		/// <summary>
		/// Copies entries from one zip to another except if the entry name is specified as filtered off.
		/// </summary>
		public static void CopyEntriesWithFilter(string zipFilePath, ZipOutputStream to, string [] entriesFilteredOff)
		{	
			// A null filter means every entry is copied.
			ArrayList list = entriesFilteredOff != null ? new ArrayList(entriesFilteredOff) : new ArrayList();
			ZipFile from = new ZipFile(zipFilePath);
			ArrayList data = new ArrayList();

			// The names are read first and the archive is closed, then it is reopened for each
			// entry while copying.
			foreach(ZipEntry zipEntry in from)
			{															
				data.Add (zipEntry.Name);								
			}
			from.Close();		                   
			
			foreach (string entryName in data) 
			{
				if (!list.Contains(entryName)) 
				{
					from = new ZipFile(zipFilePath);
					ZipEntry zipEntry = from.GetEntry (entryName);
					// Every copied entry is recompressed with Deflate, whatever method it used
					// before.
					zipEntry.CompressionMethod = CompressionMethod.Deflated;
                    to.PutNextEntry(zipEntry);                   
					try
					{
						Stream inputStream = from.GetInputStream (zipEntry);	
						try
						{
							CopyStream(inputStream, to);
						}
						finally
						{
							inputStream.Close();
						}
					}
					finally
					{
						to.CloseEntry();
						from.Close();
					}
				}
			}
		}
		
		/// <summary>
		/// Ensures that a path built from an entry name lies within the given directory.
		/// </summary>
		private static void CheckInsideDirectory(string baseDir, string path, 
				string zipFilePath, string entryName)
		{
			// An empty base means the current directory, and a relative path is resolved against
			// it.
			string basePath = Path.GetFullPath((baseDir == null || baseDir.Length == 0) ? "." : baseDir);
			string fullPath = Path.GetFullPath((baseDir == null || baseDir.Length == 0) 
					? Path.Combine(basePath, path) : path);
			// Matching against the base plus a separator stops a sibling such as "outdir2" from
			// passing as being inside "outdir".
			string prefix = basePath.EndsWith(Path.DirectorySeparatorChar.ToString()) 
					? basePath : basePath + Path.DirectorySeparatorChar;
			// The comparison ignores case, which matches case-insensitive Windows paths.
			if (!fullPath.Equals(basePath, StringComparison.OrdinalIgnoreCase) 
					&& !fullPath.StartsWith(prefix, StringComparison.OrdinalIgnoreCase))
			{
				throw new ExtractZipEntryException(entryName, zipFilePath, 
						"Entry path lies outside the extraction directory.");
			}
		}
		
		/// <summary>
		/// Copies from one stream to another.
		/// </summary>
		/// <param name="from">A stream to copy from.</param>
		/// <param name="to">A stream to copy to</param>
		public static void CopyStream(Stream from,  Stream to)
		{
			byte [] buffer = new byte[8192];
			int ammountRead = 0;
			while((ammountRead = from.Read(buffer, 0, buffer.Length)) > 0)
			{
				to.Write(buffer, 0, ammountRead);
			}
		}
		
		/// <summary>
		/// Gets a a input stream to the entry within a zip file.
		/// <para>The responsibility for closing the stream belongs to the caller.</para>
		/// </summary>
		/// <param name="zipFilePath">The zip file path.</param>
		/// <param name="entryName">The file to name.</param>
		/// <returns>a input stream to the entry within a zip file</returns>		
		public static Stream GetStream(string zipFilePath, string entryName)
		{			
			Stream fromStream = null;
			ZipInputStream s = null;
			try
			{
				s = new ICSharpCode.SharpZipLib.Zip.ZipInputStream(
						File.OpenRead(zipFilePath));			
				ZipEntry theEntry;
				while ((theEntry = s.GetNextEntry()) != null)
				{     										
					// Slashes are normalised in both names, so "a/b" and "a\b" match; the
					// comparison is otherwise exact and case-sensitive.
					string name=theEntry.Name.Replace('/', '\\');
					if (name.Equals(entryName.Replace('/', '\\')))
					{
						// The ZipInputStream itself is returned, positioned at the entry's data,
						// so the caller must close it.
						fromStream=s;
						break;
					}
				}
			}
			catch(FileNotFoundException fnfe)
			{
				throw new ExtractZipEntryException(entryName, zipFilePath, fnfe.ToString());
			}
			finally
			{
				if (fromStream == null && s != null)
				{
					s.Close();
				}
			}
			// When nothing matches, null is returned and the ZipInputStream is closed here.
			return fromStream;			
		}
		
		/// <summary>
		/// Finds entries within a zip file matching a certain extension type.
		/// </summary>
		/// <param name="zipFilePath">The zipfile path.</param>
		/// <param name="suffix">The extension in the form .extension</param>
		/// <returns>An array of zip file entries.</returns>
		public static string [] FindEntries(string zipFilePath, string extensionName)
		{
			ICSharpCode.SharpZipLib.Zip.ZipInputStream s = new ICSharpCode.SharpZipLib.Zip.ZipInputStream(
					File.OpenRead(zipFilePath));
			ZipEntry theEntry = null;
			ArrayList entryNames=new ArrayList();
			try
			{
				while ((theEntry = s.GetNextEntry()) != null)
				{     
					// A null or blank extension returns all entries, directories included.
					if (extensionName != null && extensionName.Trim().Length > 0)
					{
						// The suffix test is case-sensitive.
						if (theEntry.Name.EndsWith(extensionName))
						{
							entryNames.Add(theEntry.Name);
						}
					}
					else
					{
						entryNames.Add(theEntry.Name);
					}
					s.CloseEntry(); 
				}
			}
			finally
			{
				s.Close();
			}
			return (string [])entryNames.ToArray(typeof(string));	
		}
	}
}

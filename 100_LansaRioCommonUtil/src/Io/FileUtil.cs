using System;
using System.IO;
using System.Collections;

using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Io
{
  /// <summary>
  /// Collection of Input/Output utility methods
  /// </summary>
	public class FileUtil
	{
    /// <summary>
    /// Extracts the directory name from a file name.
    /// This method replaces the JFC method File.getParent(), which is broken:
    ///  It doesn't work if the File's supplied filename is only a relative name (ie has no path)
    /// </summary>
    /// <param name="fileName"></param>
    /// <returns></returns>
    public static string GetDirectoryName(string fileName)
    {
      // Only the platform separator is searched for, so a name with no separator yields null
      // rather than an empty string, and callers must allow for that. For "dir\a.txt" on Windows
      // the result is "dir"; for "a.txt" it is null.
      int index = fileName.LastIndexOf(Path.DirectorySeparatorChar);
      return (index != -1) ? fileName.Substring(0, index) : null;
    }

    /// <summary>Copies the given <MESSAGE>sourceDir</MESSAGE> and its contents (only files, not subdirectories)
    /// to the given <MESSAGE>targetDir</MESSAGE> directory, which will be created if it doesn't already exist.
    /// No action at all is taken if the given <MESSAGE>sourceDir</MESSAGE> doesn't exist.
    /// The given <MESSAGE>sourceDirs</MESSAGE> contents are left intact (i.e. they aren't removed).
    /// </summary>
    /// <param name="sourceDir"></param>
    /// <param name="targetDir"></param>
    public static void CopyFiles( DirectoryInfo sourceDir, DirectoryInfo targetDir )
    {
	    ArgumentHelper.CheckNotNull( "sourceDir", sourceDir);
      ArgumentHelper.CheckNotNull( "targetDir", targetDir);

      // The null test repeats what the argument checks above already guarantee; a missing source
      // directory is quietly ignored.
      if ( sourceDir != null && sourceDir.Exists )
      {
        // The file list is taken before the target is created, so if the target lies inside the
        // source it is not copied into itself.
        FileInfo[] files = sourceDir.GetFiles();
        if (!targetDir.Exists)
        {
          targetDir.Create();
        }

        foreach( FileInfo file in files )
        {
          // File.Copy without an overwrite flag throws IOException when a file of the same name is
          // already in the target, and files copied before that point stay in place.
          System.IO.File.Copy( file.FullName,
                                 targetDir.FullName +
                                 Path.DirectorySeparatorChar+ file.Name );
        }
      }
    }

    /// <summary>Fully deletes the given directory and everything in it.
    /// No action at all is taken if the given directory does not exist (specifically, no exceptions are thrown).
    /// </summary>
    /// <param name="directory"></param>
    public static void RecursivelyDelete( DirectoryInfo directory )
    {
      // Null and missing directories are both no-ops, so this can be called during cleanup without
      // first checking.
      if (directory != null && directory.Exists )
      {
        directory.Delete(true);
      }
    }

    /**
     * Find the path of the system temporary directory and create the
     * named directory in it.  If the named directory already exists,
     * all its contents (including any subdirs) are deleted.
     */
    /// <summary>Create the named directory in the system's temp file directory
    /// </summary>
    /// <param name="name">String giving name of temporary directory</param>
    /// <returns>DirectoryInfo indicating path of named temp directory</returns>
    public static DirectoryInfo CreateTempDir(string name)
    {
      ArgumentHelper.CheckNotNullOrEmpty("name", name);

      // GetTempPath already ends in a separator, so the joined path holds a doubled separator,
      // which Windows path handling accepts.
      string path = Path.GetTempPath() + Path.DirectorySeparatorChar + name;

      if (Directory.Exists(path))
      {
        //
        // Delete existing junk from temp directory so we start fresh
        //
        try
        {
          // Clearing read-only on the folder itself may fail, and a failure here is ignored so the
          // delete can still be tried.
          File.SetAttributes(path, FileAttributes.Normal);
        }
        catch (Exception)
        {
        }
        // Only files directly in the folder have their attributes cleared; read-only files in
        // subfolders can still make the recursive delete below throw.
        foreach (string entry in Directory.GetFiles(path))
        {
          File.SetAttributes(entry, FileAttributes.Normal);
        }

        Directory.Delete(path, true);
      }

      // The folder is always recreated empty, so anything a caller left there earlier is lost.
      return Directory.CreateDirectory(path);

    }

    /**
     * Tests if a file is on a virtual drive by testing if the file path is
     * a target of a symbolic link drive mapping.
     *
     * @param file absolute fully qualified path of file
     *
     * @return true if file is on a virtual drive, false otherwise
     */
    /// <summary>
    /// Tests if a file is on a virtual drive by testing if the file path is a target of
    /// a symbolic link drive mapping.
    /// </summary>
    /// <param name="file">absolute fully qualified path of file</param>
    /// <returns>true if file is on a virtual drive, false otherwise</returns>
    public static bool IsOnVirtualDrive(string file)
    {
      // A char array of 1024 characters is handed to the native call as a writable buffer, and its
      // length is the ucchMax passed in.
      char[] chars = new char[1024];
      // The first two characters of the full path are taken as the drive, for example "S:"; a UNC
      // path gives "\\" here, which is not a device name.
      string drive = new System.IO.FileInfo(file).FullName.Substring(0,2);
      int result = QueryDosDevice(drive, chars, chars.Length);
      string buffer = new string(chars);
      if (result == 0)
      {
        return false;
      }
      // The count from QueryDosDevice includes the terminating nulls of a multi-string result, so
      // two characters are dropped to leave just the target path.
      buffer = new string(buffer.ToCharArray(), 0, result - 2);
      bool startsWithMapping = buffer.StartsWith("\\??\\");
      // For a mapping such as "\??\C:\work" the character at index 5 is the colon after the host
      // drive letter. A target shorter than six characters would make this index throw.
      bool endsWithVirtualDrive = buffer[5] == ':';
      return startsWithMapping && endsWithVirtualDrive;
    }

    /**
   * Given a file path where the drive is a virtual drive,
   * attempts to translate that path into the physical path on the host drive.
   *
   * @param file fully qualified absolute path of file
   *
   * @return the fully qualified absolute physical path of the file
   */
    /// <summary>
    ///  Given a file path where the drive is a virtual drive,
    ///  attempts to translate that path into the physical path on the host drive.
    /// </summary>
    /// <param name="file">fully qualified absolute path of file</param>
    /// <returns>the fully qualified absolute physical path of the file</returns>
    public static string GetPhysicalPath(string file)
    {
      string virtualPath = new System.IO.FileInfo(file).FullName;
      char drive = virtualPath[0];
      char[] chars = new char[1024];
      // The result is only used if the target begins with "\??\", which is the form a drive
      // mapping takes. A plain device name such as "\Device\HarddiskVolume1" is left unchanged.
      int result = QueryDosDevice(drive + ":", chars, chars.Length);
      string buffer = new string(chars);
      if (result != 0 && buffer.StartsWith("\\??\\"))
      {
        // As above, two characters are trimmed to drop the trailing nulls counted by the native
        // call.
        buffer = new string(buffer.ToCharArray(), 0, result - 2);
        // at this point, buffer should be fully qualified path of physical drive
        // replace "c:" in file with that and return
        return file.Replace(string.Concat( drive, ':'), buffer.Substring(4));
      }
      // the path is not on a virtual drive.
      return file;
    }

    /**
     * Calls getPhysicalPath(String) on the given file and returns
     * returns a file object representing the fully qualified, absolute
     * physical path of the given virtual file.
     *
     * @param virtualFile file object representing a file that is accessed via
     * a virtual drive
     *
     * @return a file object representing the same file but accessed via the
     * physical drive where the file resides
     */
    /// <summary>
    /// Calls GetPhysicalPath(string) on the given file and returns
    /// returns a file object representing the fully qualified, absolute
    /// physical path of the given virtual file.
    /// </summary>
    /// <param name="virtualFile">file object representing a file that is accessed via a virtual drive</param>
    /// <returns>a file object representing the same file but accessed via the physical drive where the file resides</returns>
    public static FileInfo GetPhysicalFile( FileInfo virtualFile )
    {
      // Throws NullReferenceException for a null argument, since no argument check is made.
      return new FileInfo(GetPhysicalPath(virtualFile.FullName));
    }

    /** Closes the given stream, if it is not null
     */
    /// <summary>
    /// Closes the given stream, if it is not null
    /// </summary>
    public static void Close(System.IO.Stream stream)
    {
      if (stream != null)
      {
        // Exists so callers can close in a finally block without a null test of their own.
        stream.Close();
      }
    }

    /**
     * Creates the given directory, if it does not already exists
     */
    /// <summary>
    /// Creates the given directory, if it does not already exists
    /// </summary>
    /// <param name="dirPath"></param>
    public static void CreateDirs(string dirPath)
    {
      CreateDirs(new DirectoryInfo(dirPath));
    }

    /**
     * Creates the given directory (including needed parent directories),
     * if it does not already exist.
     * This method is a much simpler replacement for mkdirs(), which is
     * broken under VMWare product version 5.0 final for reasons unknown.
     */
    /// <summary>
    /// Creates the given directory (including needed parent directories),
    /// if it does not already exist.
    /// This method is a much simpler replacement for mkdirs(), which is
    /// broken under VMWare product version 5.0 final for reasons unknown.
    /// </summary>
    /// <param name="dirInfo"></param>
    public static void CreateDirs(DirectoryInfo dirInfo)
    {
      if (!dirInfo.Exists)
      {
        // Ensure parent dir exists also - if it doesn't, create it first
        DirectoryInfo parentDir = dirInfo.Parent;
        // Recursion stops at the first ancestor that exists. For a drive root that does not exist,
        // Parent is null and this line throws NullReferenceException.
        CreateDirs(parentDir.FullName);

        // Now we know parent dir exists, create this dir
        dirInfo.Create();
      }
    }

    /// <summary>Generates a potentially recursive list of <see cref="FileInfo" />s of given <MESSAGE>rootDir</MESSAGE> directory,
    /// using given <MESSAGE>fileFilter</MESSAGE> and given <MESSAGE>searchPatten</MESSAGE>.
    /// If the given <MESSAGE>rootDir</MESSAGE> doesn't exist, this method throws a DirectoryNotFoundException.
    /// <para><b>See Also:</b><seealso cref="FileFilterMethod" /></para>
    /// @param searchPatten represents the search patten, which is not a regular expression.
    /// @return List containing <code>FileInfo</code>.
    /// </summary>
    /// <param name="rootDir"></param>
    /// <param name="fileFilter"></param>
    /// <param name="searchPatten"></param>
    /// <param name="recursive"></param>
    /// <returns></returns>
    public static FileInfo[] FindFiles(System.IO.DirectoryInfo rootDir, FileFilterMethod fileFilter, string searchPatten, bool recursive)
    {
      NullArgumentException.Check("rootDir", rootDir);
      NullArgumentException.Check("fileFilter", fileFilter);

      if (!rootDir.Exists)
      {
        // A missing root is an error here, whereas CopyFiles silently ignores a missing source.
        throw new DirectoryNotFoundException( "Directory " + rootDir.FullName + " does not exist.");
      }

      ArrayList files = new ArrayList();

      FileInfo[] fileList = null;
      // A null or blank pattern means all files, so whitespace is never passed to GetFiles.
      if ((searchPatten != null) && (searchPatten.Trim().Length > 0))
      {
        fileList = rootDir.GetFiles(searchPatten);
      }
      else
      {
        fileList = rootDir.GetFiles();
      }

      foreach (FileInfo file in fileList)
      {
        // The filter is applied to files only; when recursive is true every subdirectory is still
        // searched, whatever the filter says.
        if ( fileFilter.Invoke(file) )
        {
          files.Add(file);
        }
      }

      if (recursive)
      {
        var dirs = rootDir.GetDirectories();
        foreach (var dir in dirs)
        {
          var list = FindFiles(dir, fileFilter, searchPatten, recursive);
          // The order is depth-first: the files of a directory come before those of its
          // subdirectories.
          files.AddRange(list);
        }

      }
      return (FileInfo[]) files.ToArray(typeof(FileInfo));
    }

    /// <summary>Generates a recursive list of <see cref="FileInfo" />s of given <MESSAGE>rootDir</MESSAGE> directory,
    /// using given <MESSAGE>searchPatten</MESSAGE>.
    /// If the given <MESSAGE>rootDir</MESSAGE> doesn't exist, this method throws a DirectoryNotFoundException.
    /// @param searchPatten represents the search patten that is applied to the file name.
    /// @return List containing <code>FileInfo</code>.
    /// </summary>
    /// <param name="rootDir"></param>
    /// <param name="searchPatten"></param>
    /// <returns></returns>
    public static FileInfo[] FindFilesRecursively(DirectoryInfo rootDir, string searchPatten)
    {
      NullArgumentException.Check("rootDir", rootDir);
      // Unlike FindFiles, a pattern is required here and no per-file filter is applied.
      EmptyStringArgumentException.Check("searchPatten", searchPatten);
      if (!rootDir.Exists)
      {
        // This message uses DirectoryInfo.ToString, which gives the path as it was passed in, not
        // the full path used in FindFiles.
        throw new DirectoryNotFoundException(rootDir + " does not exist.");
      }

      ArrayList files = new ArrayList();

      FileInfo[] fileList = rootDir.GetFiles(searchPatten);

      foreach ( FileInfo file in fileList )
      {
        files.Add(file);
      }

      var dirs = rootDir.GetDirectories();
      foreach (var dir in dirs)
      {
        var list = FindFilesRecursively(dir, searchPatten);
        files.AddRange(list);
      }

      return (FileInfo[]) files.ToArray(typeof(FileInfo));
    }

    /// <summary>Creates a file, overwriting an existing file, and writes the given String to it.
    /// Creates the containing directory if it doesn't already exist.
    /// </summary>
    /// <param name="fileInfo"></param>
    /// <param name="contents"></param>
    public static void CreateFile(FileInfo fileInfo, string contents)
    {
      NullArgumentException.Check("fileInfo", fileInfo);
      CreateFile(fileInfo.FullName, contents);
    }

    /// <summary>
    /// Creates a file, overwriting an existing file, and writes the given String to it.
    /// Creates the containing directory if it doesn't already exist.
    /// </summary>
    /// <param name="filePath"></param>
    /// <param name="contents"></param>
    public static void CreateFile(string filePath, string contents)
    {
      EmptyStringArgumentException.Check("filePath", filePath);
      NullArgumentException.Check("contents", contents);

      // Passing the directory part to CreateDirs first means writing into a new folder does not
      // fail with DirectoryNotFoundException.
      string dirName = GetDirectoryName(filePath);
      if (!string.IsNullOrEmpty(dirName))
      {
        CreateDirs(dirName);
      }
  
      StreamWriter writer = null;

      try
      {
        // FileMode.Create truncates any existing file. StreamWriter with no encoding given writes
        // UTF-8 without a byte order mark.
        writer = new StreamWriter(new FileStream(filePath, FileMode.Create, FileAccess.Write));
        writer.Write(contents);
        writer.Flush();
      }
      finally
      {
        if ( writer != null )
        {
          // Closing the writer also closes the FileStream it wraps. If the StreamWriter
          // constructor throws, the stream is left for the finaliser.
          writer.Close();
        }
      }
    }


    /**
     * Given a drive and a DosTargetPath, this populates the buffer and returns the
     * number of characters written to the buffer (not including the null
     * terminator)
     *
     * @param lpDeviceName device naem to query
     * @param lpTargetPath array of char to hold the results of this query
     * @param ucchMax max length of the array
     *
     * @return number of chars copied to lpTargetPath buffer
     */
    /// <summary>
    /// Given a drive and a DosTargetPath, this populates the buffer and returns the
    /// number of characters written to the buffer (not including the null
    /// terminator)
    /// </summary>
    /// <param name="lpDeviceName">device naem to query</param>
    /// <param name="lpTargetPath">array of char to hold the results of this query</param>
    /// <param name="ucchMax">max length of the array</param>
    /// <returns>number of chars copied to lpTargetPath buffer</returns>
    [System.Runtime.InteropServices.DllImport("kernel32", CharSet=System.Runtime.InteropServices.CharSet.Auto)]
    private static extern int QueryDosDevice
      (
      [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPTStr)]
      string lpDeviceName, 
      [System.Runtime.InteropServices.Out] 
      char[] lpTargetPath, 
      int ucchMax);

    // Prevent instantiation since there are only static methods
    private FileUtil() {}

  }
}

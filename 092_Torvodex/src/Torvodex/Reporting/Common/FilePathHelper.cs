/*
 * Provides static checks that a supplied string is a usable relative path, absolute path or file
 * name, plus a cleaner for file names. Each method trims its input first and treats null or blank
 * input as invalid.
 */
using System;
using System.IO;

using Torvodex.Reporting.Common.Extenders;

namespace Torvodex.Reporting.Common
{
    /// <summary>
    /// Validate file path information
    /// </summary>
    public static class FilePathHelper
    {
        /// <summary>
        /// Validate relative path like "dir\dir\"
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public static bool IsValidRelativePath(string path)
        {
            // Null stays null so the next test rejects it; otherwise surrounding whitespace is
            // ignored.
            path = path == null ? path : path.Trim();

            if (string.IsNullOrEmpty(path))
            {
                return false;
            }

            // A colon would make the path drive-qualified, so it is rejected along with invalid
            // path characters.
            if (path.Contains(Path.GetInvalidPathChars()) || path.Contains(new char[] { ':' }))
            {
                return false;
            }

            // Blocks parent-directory steps written with a backslash, e.g. "dir\..\x" fails.
            if (path.Contains(@"..\"))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Validate absolute path like "d:\dir\dir\"
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public static bool IsValidAbsolutePath(string path)
        {
            path = path == null ? path : path.Trim();

            if (string.IsNullOrEmpty(path))
            {
                return false;
            }

            if (path.Contains(Path.GetInvalidPathChars()))
            {
                return false;
            }

            if (!Path.IsPathRooted(path))
            {
                return false;
            }

            // Being rooted is not enough on its own: "\dir" is rooted but has neither a drive
            // colon nor a UNC prefix, so it fails, while "d:\dir" and "\\server\share" pass.
            return path.Contains(":") || path.StartsWith(@"\\");
        }

        /// <summary>
        /// Validate file name, like "a.txt"
        /// </summary>
        /// <param name="fileName"></param>
        /// <returns></returns>
        public static bool IsValidFileName(string fileName)
        {
            fileName = fileName == null ? fileName : fileName.Trim();

            if (string.IsNullOrEmpty(fileName))
            {
                return false;
            }

            if (fileName.Contains(Path.GetInvalidFileNameChars()))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Remove invalid file name chars
        /// </summary>
        /// <param name="fileName"></param>
        /// <returns></returns>
        public static string MakeValidFileName(string fileName)
        {
            fileName = fileName == null ? fileName : fileName.Trim();

            if (string.IsNullOrEmpty(fileName))
            {
                // Blank input gives null rather than an empty name.
                return null;
            }

            // Removes the characters that are invalid in file names from the trimmed name.
            return fileName.Remove(Path.GetInvalidFileNameChars());
        }
    }
}

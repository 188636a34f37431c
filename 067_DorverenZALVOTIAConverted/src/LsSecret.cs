/*
 * Reads a text file and, when its first line is a marker, decodes the later lines from groups of
 * four hex digits back into characters. FileLoadAndDeCrypt reads the file, passes each encoded
 * line through FileDeCrypt, and sends the decoded second line to ValidatePassword. FileDeCrypt
 * splits a line into groups and hands each group, with its 1-based position, to GetCharactor. A
 * group that can't be parsed becomes "?". A bad line length, a missing tab or a wrong password
 * throws a FileDeCryptException subclass.
 */
using System;
using System.IO;
using LansaRio.Common.Util.Error;
using System.Runtime.InteropServices;
using LansaRio.Common.Util.Logging;
using System.Text;

namespace Dorveren.ZALVOTIA.Converted
{
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("E93861B4-DC34-4692-BECB-CE3523365314")]
    [ComVisible(true)]
    public class LsSecret : ILsSecret
    {
        /// <summary>
        /// Each encoded character takes four hex digits, so an encoded line's length must be
        /// divisible by this.
        /// </summary>
        private static readonly int CHAR_LENGTH = 4;
        private static readonly string ASTERISK = "*";
        private static readonly string ZERO = "0";
        private static readonly string UNRECOGNIZED_CHAR = "?";
        /// <summary>
        /// A first line equal to this after trimming marks the file as encoded; any other first
        /// line means the file is returned as read.
        /// </summary>
        private static readonly string ENCODE_FLAG = "/*LASAG-19630523*/";
        private static readonly string TAB = "\t";

        private static ISSLog s_log = new SSLog(typeof(LsSecret));

        /// <summary>
        /// An unencoded file comes back line for line. For an encoded file the marker and password
        /// lines are dropped, and only the decoded lines from the third onward are returned, each
        /// ended by AppendLine.
        /// </summary>
        public string FileLoadAndDeCrypt(string fileName, string password, bool ingorePassword)
        {
            ArgumentHelper.CheckNotNullOrEmpty("fileName", fileName);
            int lineCount = 0;
            string newFileName = fileName;
            bool encodeFilesFlag = false;
            StringBuilder decodedStr = new StringBuilder();
            s_log.Debug("Load and DeCrypt file \"{0}\"",
                fileName);
            // If the name doesn't exist, the name with ".LSX" appended is tried. If neither
            // exists, only a warning is logged and an empty string is returned.
            if (!File.Exists(newFileName))
            {
                newFileName = fileName + ".LSX";
            }
            if (File.Exists(newFileName))
            {
                using (StreamReader reader = new StreamReader(newFileName))
                {
                    string line;
                    while ((line = reader.ReadLine()) != null)
                    {
                        lineCount++;
                        if (lineCount == 1)
                        {
                            // Only the first line sets the mode, and the flag then holds for every
                            // later line.
                            encodeFilesFlag = (line.Trim() == ENCODE_FLAG);
                            if (!encodeFilesFlag)
                            {
                                decodedStr.AppendLine(line);
                            }
                        }
                        else
                        {
                            if (encodeFilesFlag)
                            {
                                if (lineCount == 2)
                                {
                                    // The decoded second line holds the stored password before a
                                    // tab. It is checked but never added to the result, so a
                                    // mismatch ends the load with an exception.
                                    line = FileDeCrypt(line);
                                    ValidatePassword(newFileName, password, line, ingorePassword);
                                }
                                else
                                {
                                    // A line whose length isn't a multiple of four throws out of
                                    // the whole load, while a single bad group only becomes "?".
                                    decodedStr.AppendLine(FileDeCrypt(line));
                                }
                            }
                            else
                            {
                                decodedStr.AppendLine(line);
                            }
                        }
                    }
                }
            }
            else
            {
                s_log.Warn("Can't find file \"{0}\"",
                    newFileName);
            }
            return decodedStr.ToString();
        }

        /// <summary>
        /// Groups are taken from the end of the buffer, so the decoded characters come out in
        /// reverse group order. An empty buffer returns an empty string.
        /// </summary>
        public string FileDeCrypt(string buffer)
        {
            ArgumentHelper.CheckNotNull("buffer", buffer);
            int charCount = 0;
            StringBuilder decodedStr = new StringBuilder();
            char[] hex = buffer.ToCharArray();
            if (hex.Length % CHAR_LENGTH != 0)
            {
                s_log.Error("Can't decrypt the buffer : \"{0}\"",
                    buffer);
                throw new TextDeCryptException(buffer);
            }
            // i points at the last digit of the current group. For "12345678", i=7 takes "5678" as
            // count 1, then i=3 takes "1234" as count 2, which GetCharactor rotates to "2341".
            for (int i = buffer.Length - 1; i >= 0; i = i - CHAR_LENGTH)
            {
                char[] hexChars = new char[CHAR_LENGTH];
                for (int j = 0; j < CHAR_LENGTH; j++)
                {
                    int index = i - (CHAR_LENGTH - j - 1);
                    hexChars[j] = hex[index];
                }
                charCount++;
                try
                {
                    decodedStr.Append(GetCharactor(hexChars, charCount));
                }
                catch (TextDeCryptException ex)
                {
                    // A group that isn't valid hex costs one "?" instead of failing the whole
                    // line.
                    decodedStr.Append(UNRECOGNIZED_CHAR);
                    s_log.Warn(ex);
                }
            }

            return decodedStr.ToString();
        }

        /// <summary>
        /// The tab check comes first, so a missing tab, or a tab at index 0, throws
        /// CorruptFileException even when ingorePassword is true.
        /// </summary>
        private void ValidatePassword(string fileName, string password, string line, bool ingorePassword)
        {
            string decryptPassword;
            int tabIndex = line.IndexOf(TAB);
            if (tabIndex > 0)
            {
                // For example, "abc\tx" gives tabIndex 3 and the stored password "abc". A supplied
                // " ABC " matches because both sides are trimmed or upper-cased.
                decryptPassword = line.Substring(0, tabIndex).Trim();

                // A null password skips the comparison just as ingorePassword does, but an empty
                // one is still compared.
                if (!ingorePassword && password != null && password.Trim().ToUpper() != decryptPassword.ToUpper())
                    throw new DeCryptPasswordIncorrectException();
            }
            else
            {
                s_log.Error("The file is corrupt.Can't find tab from file \"{0}\"", fileName);
                throw new CorruptFileException(fileName);
            }
        }

        /// <summary>
        /// Builds a four-digit hex string from the group according to count and parses it as one
        /// UTF-16 unit. Four hex digits reach at most 0xFFFF, so the char cast always fits.
        /// </summary>
        private char GetCharactor(char[] hexChars, int count)
        {
            StringBuilder hexString = new StringBuilder();
            Func<string, char> convertToChar = delegate (string secretChar)
            {
                try
                {
                    // Any parse failure, such as a non-hex digit, is logged and rethrown as
                    // TextDeCryptException, which FileDeCrypt catches.
                    return (char)Convert.ToInt32(secretChar, 16);
                }
                catch
                {
                    s_log.Error("Can't decrypt \"{0}\"", secretChar);
                    throw new TextDeCryptException(secretChar);
                }
            };
            // Every fourth group (count 4, 8, …) is rotated left one digit and may hold '*' for
            // '0'. For example, "1*23" becomes "*231" and then "0231".
            if (count % CHAR_LENGTH == 0)
            {
                hexString.Append(hexChars[1]);
                hexString.Append(hexChars[2]);
                hexString.Append(hexChars[3]);
                hexString.Append(hexChars[0]);

                return convertToChar(hexString.ToString().Replace(ASTERISK, ZERO));
            }
            else if (count % 2 == 0)
            {
                // Other even positions (2, 6, 10, …) get the same rotation without the '*'
                // replacement, so a '*' here fails to parse and becomes "?".
                hexString.Append(hexChars[1]);
                hexString.Append(hexChars[2]);
                hexString.Append(hexChars[3]);
                hexString.Append(hexChars[0]);

                return convertToChar(hexString.ToString());
            }
            else
            {
                // Odd positions are parsed in their stored order.
                hexString.Append(hexChars[0]);
                hexString.Append(hexChars[1]);
                hexString.Append(hexChars[2]);
                hexString.Append(hexChars[3]);

                return convertToChar(hexString.ToString());
            }
        }
    }
}

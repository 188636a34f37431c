/*
 * Static conversion helpers for values read from the database, and for comparing dotted version
 * strings. Also reads an update script's version from a leading "--" comment line. Version checks
 * parse each dot-separated part as an integer and compare the parts one by one.
 */
using System;
using System.Linq;
using System.Text;
using System.IO;

namespace AlnoLix.Tools
{
    public class DWConvertion
    {
        private DWConvertion()
        { }

        #region Convert to String
        public static string ToString(object Obj)
        {
            string Value = null;
            // DBNull becomes null, while strings and every other object are returned through
            // ToString().
            if (Obj.GetType() == typeof(string))
            {
                Value = Obj.ToString();
            }
            else if (Obj != System.DBNull.Value)
            {
                Value = Obj.ToString();
            }
            return Value;
        }
        #endregion
        #region Convert to boolean

        public static bool ToBoolean(object Obj)
        {
            // The strings "0" and "1" are mapped here. Everything else, such as "True", goes to
            // Convert.ToBoolean, which throws for unrecognised strings.
            if (Obj != null && Obj.GetType() == typeof(string))
            {
                string Value = Obj.ToString();
                if (Value == "0")
                    return false;
                if (Value == "1")
                    return true;
            }
            return System.Convert.ToBoolean(Obj);
        }
        #endregion
        #region Convert to Guid

        public static Guid ToGuid(object Obj)
        {
            if (Obj != null)
            {
                if (Obj.GetType() == typeof(System.Guid))
                    return (System.Guid)Obj;
                else if (Obj.GetType() == typeof(string))
                    return new System.Guid(Obj.ToString());
            }
            // Any other type, or null, yields the default Guid, and a malformed string makes the
            // Guid constructor throw.
            return new Guid();
        }
        #endregion
        #region Database Version compatiblility
        public static bool IsNumeric(string numberString)
        {
            // An empty string returns true because the loop never runs, and char.IsNumber also
            // accepts Unicode numeric characters beyond 0-9.
            foreach (char c in numberString.ToCharArray())
            {
                if (!char.IsNumber(c))
                    return false;
            }
            return true;
        }
        public static bool CheckDBVersion(string neededVersion, string scriptVersion)
        {
            bool result = true;

            if (neededVersion.Length == 3)
                neededVersion += ".0.0";

            string[] nVersion = new string[4];
            string[] sVersion = new string[4];

            nVersion = neededVersion.Split('.');
            sVersion = scriptVersion.Split('.');

            for (int iIndex = 0; iIndex < 4; iIndex++)
            {
                if (int.Parse(sVersion[iIndex]) > int.Parse(nVersion[iIndex]))
                    break;

                if (int.Parse(sVersion[iIndex]) < int.Parse(nVersion[iIndex]))
                {
                    result = false;
                    break;
                }
            }

            return result;
        }

        public static string AlignVersion(string sVersion, int parts)
        {
            string[] strArray = sVersion.Split('.');
            int num = parts;

            // A zero or negative part count still produces one part.
            if (num <= 0)
            {
                num = 1;
            }
            StringBuilder builder = new StringBuilder();

            for (int i = 0; i < num; i++)
            {
                int result = 0;

                if (strArray.Length > i)
                {
                    result = Convert.ToInt32(strArray[i]);
                }
                if (builder.ToString().Length > 0)
                {
                    builder.Append('.');
                }
                // Each part is zero-padded to five digits and missing parts become zero, so "1.2"
                // with 3 parts gives "00001.00002.00000", and string order matches numeric order
                // for parts below 100000.
                builder.Append(result.ToString("D5"));
            }
            return builder.ToString();
        }

        public static string ReadUpdateScriptVersion(string path)
        {
            string version = null;
            if (!string.IsNullOrEmpty(path) && File.Exists(path))
            {
                string currentLine = string.Empty;
                string updateScriptVersion = string.Empty;
                int   I = 0;
                bool found = false;
                using (StreamReader sr = new StreamReader(path))
                {
                    // Only the first five lines are examined, and reading stops at the first line
                    // that starts with "--".
                    while ((currentLine = sr.ReadLine()) != null && I < 5 && !found)
                    {

                        if (currentLine.StartsWith("--"))
                        {
                            // Trimming runs before the dashes are removed, so "-- 1.2.3" yields "
                            // 1.2.3" with its leading space. Null is returned when no such line
                            // exists.
                            updateScriptVersion = currentLine.Trim().Replace("--", string.Empty);
                            found = true;
                        }
                        I++;
                    }

                    sr.Close();
                }
                if (found)
                {
                    version = updateScriptVersion;
                }
            }
            return version;
        }
        #endregion
    }
}

using System;
using Torvodex.Common.Controls;
using Torvodex.onVision.SpreadsheetDialogs.Resources;

namespace Torvodex.onVision.SpreadsheetDialogs.Common
{
    /// <summary>Which name of an object is checked.</summary>
    public enum UniqueNameType
    {
        /// <summary>The name the user gave the object.</summary>
        Original
    }

    /// <summary>
    /// Checks a name typed for an object: not empty, not longer than the limit, no control
    /// characters. A fault is shown through the messages and makes IsValid false.
    /// </summary>
    public static class UniqueNameValidator
    {
        public static bool IsValid(IMessages messages, string name, int maxLength, UniqueNameType type)
        {
            string error = null;
            if (name == null || name.Trim().Length == 0)
                error = Strings.NAME_ERROR_EMPTY;
            else if (name.Length > maxLength)
                error = String.Format(Strings.NAME_ERROR_TOOLONG, maxLength);
            else
            {
                foreach (char c in name)
                {
                    if (Char.IsControl(c))
                    {
                        error = Strings.NAME_ERROR_INVALIDCHAR;
                        break;
                    }
                }
            }

            if (error == null)
                return true;
            if (messages != null)
                messages.Error(error);
            return false;
        }
    }
}

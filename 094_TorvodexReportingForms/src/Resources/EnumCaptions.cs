/*
 * Maps the values of three enum types to the caption text shown for them. The unique-name style
 * and execution location captions come from the Strings resources, while server versions get fixed
 * product names. Each method is an extension method, so callers write value.Caption(). A value the
 * switch does not name, such as a number cast to the enum, gets the shared default caption instead
 * of an exception.
 */
using Torvodex.Olap.ObjectModel;

namespace Torvodex.Reporting.Forms.Resources
{
    /// <summary>The captions the alias dialogs show for the values of the alias settings.</summary>
    public static class EnumCaptions
    {
        public static string Caption(this UniqueNameStyleType value)
        {
            switch (value)
            {
                case UniqueNameStyleType.KeyPath: return Strings.UniqueNameStyle_KeyPath;
                case UniqueNameStyleType.NamePath: return Strings.UniqueNameStyle_NamePath;
                case UniqueNameStyleType.Version7X: return Strings.UniqueNameStyle_Version7X;
                case UniqueNameStyleType.Unknown: return Strings.Common_Unknown;
                // Unknown has its own caption above, so only values not listed in this switch
                // reach the default caption.
                default: return Strings.Common_Default;
            }
        }

        public static string Caption(this ExecutionLocationType value)
        {
            switch (value)
            {
                case ExecutionLocationType.ClientSide: return Strings.ExecutionLocation_ClientSide;
                case ExecutionLocationType.ServerSide: return Strings.ExecutionLocation_ServerSide;
                case ExecutionLocationType.Unknown: return Strings.Common_Unknown;
                default: return Strings.Common_Default;
            }
        }

        public static string Caption(this ASVersion value)
        {
            switch (value)
            {
                // These product names are literals rather than Strings entries, so they read the
                // same in every UI language.
                case ASVersion.AS2000: return "Analysis Services 2000";
                case ASVersion.AS2005: return "Analysis Services 2005";
                case ASVersion.AS2008: return "Analysis Services 2008";
                default: return Strings.Common_Default;
            }
        }
    }
}

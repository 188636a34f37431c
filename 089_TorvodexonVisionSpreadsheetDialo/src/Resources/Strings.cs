/*
 * Gives the dialogs their localised texts through a single ResourceManager, created on first use.
 * Each property looks up its own key on every read, using the culture held in Culture. A null
 * culture makes the ResourceManager use the current UI culture. A key that the resource lacks
 * yields null.
 */
using System.Globalization;
using System.Resources;

namespace Torvodex.onVision.SpreadsheetDialogs.Resources
{
    /// <summary>
    /// The texts of the spreadsheet dialogs, read from Strings.resx (embedded as
    /// Torvodex.onVision.SpreadsheetDialogs.Resources.Strings) in the current UI culture.
    /// </summary>
    internal static class Strings
    {
        /// <summary>
        /// This manager is built on first access to ResourceManager and then shared by every text
        /// property.
        /// </summary>
        private static ResourceManager resourceMan;
        /// <summary>
        /// This stays null until Culture is set, so lookups follow the thread's current UI culture
        /// by default.
        /// </summary>
        private static CultureInfo resourceCulture;

        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new ResourceManager("Torvodex.onVision.SpreadsheetDialogs.Resources.Strings", typeof(Strings).Assembly);
                return resourceMan;
            }
        }

        internal static CultureInfo Culture
        {
            get { return resourceCulture; }
            // Setting Culture changes the lookups of all properties from then on, and setting it
            // back to null returns them to the UI culture.
            set { resourceCulture = value; }
        }

        internal static string TEXT_YES
        {
            // Each read asks the manager again, so a Culture change takes effect on the next read
            // of any property.
            get { return ResourceManager.GetString("TEXT_YES", resourceCulture); }
        }

        internal static string TEXT_NO
        {
            get { return ResourceManager.GetString("TEXT_NO", resourceCulture); }
        }

        internal static string ACTIONS_PARAMETER_NAME_EXPORTTYPE
        {
            get { return ResourceManager.GetString("ACTIONS_PARAMETER_NAME_EXPORTTYPE", resourceCulture); }
        }

        internal static string ACTIONS_PARAMETER_NAME_FILEEXTENSION
        {
            // This text is the display name of the file extension parameter.
            get { return ResourceManager.GetString("ACTIONS_PARAMETER_NAME_FILEEXTENSION", resourceCulture); }
        }

        internal static string ACTIONS_PARAMETER_NAME_GLOBALLIST
        {
            get { return ResourceManager.GetString("ACTIONS_PARAMETER_NAME_GLOBALLIST", resourceCulture); }
        }

        internal static string ACTIONS_PARAMETER_NAME_SHOWPRINTSETTINGS
        {
            get { return ResourceManager.GetString("ACTIONS_PARAMETER_NAME_SHOWPRINTSETTINGS", resourceCulture); }
        }

        internal static string ACTIONS_PARAMETER_NAME_SHOWSCROLLBARS
        {
            get { return ResourceManager.GetString("ACTIONS_PARAMETER_NAME_SHOWSCROLLBARS", resourceCulture); }
        }

        internal static string ACTIONS_PARAMETER_NAME_VARIABLE
        {
            get { return ResourceManager.GetString("ACTIONS_PARAMETER_NAME_VARIABLE", resourceCulture); }
        }

        internal static string ACTIONS_EXPORTTYPE_HTML
        {
            get { return ResourceManager.GetString("ACTIONS_EXPORTTYPE_HTML", resourceCulture); }
        }

        internal static string ACTIONS_EXPORTTYPE_PDF
        {
            get { return ResourceManager.GetString("ACTIONS_EXPORTTYPE_PDF", resourceCulture); }
        }

        internal static string ACTIONS_EXPORTTYPE_EXCEL
        {
            get { return ResourceManager.GetString("ACTIONS_EXPORTTYPE_EXCEL", resourceCulture); }
        }

        internal static string ACTIONS_EXPORTTYPE_EXCELPRINTOUT
        {
            get { return ResourceManager.GetString("ACTIONS_EXPORTTYPE_EXCELPRINTOUT", resourceCulture); }
        }

        internal static string ACTIONS_ERROR_PARAMETER_VALUENOTVALID
        {
            // The same text reports both a blank file extension and a context object whose type is
            // not among the allowed ones.
            get { return ResourceManager.GetString("ACTIONS_ERROR_PARAMETER_VALUENOTVALID", resourceCulture); }
        }

        internal static string ACTIONS_ERROR_NOACTIONDEFINED
        {
            get { return ResourceManager.GetString("ACTIONS_ERROR_NOACTIONDEFINED", resourceCulture); }
        }

        internal static string ACTIONS_ERROR_CONTEXTOBJECTMISSING
        {
            // This text is reported when a context object parameter has no object chosen, that is,
            // when its id is empty.
            get { return ResourceManager.GetString("ACTIONS_ERROR_CONTEXTOBJECTMISSING", resourceCulture); }
        }

        internal static string ACTIONS_DEFINITION_CAPTION
        {
            get { return ResourceManager.GetString("ACTIONS_DEFINITION_CAPTION", resourceCulture); }
        }

        internal static string ACTIONS_DEFINITION_CAPTION_NEW
        {
            get { return ResourceManager.GetString("ACTIONS_DEFINITION_CAPTION_NEW", resourceCulture); }
        }

        internal static string ACTIONS_DEFINITION_REMOVE
        {
            get { return ResourceManager.GetString("ACTIONS_DEFINITION_REMOVE", resourceCulture); }
        }

        internal static string APPEARANCETABCTRL_OBJECTNAMEINUSE
        {
            get { return ResourceManager.GetString("APPEARANCETABCTRL_OBJECTNAMEINUSE", resourceCulture); }
        }

        internal static string BTNPROPDLG_ERROR_NOPICKDEF
        {
            get { return ResourceManager.GetString("BTNPROPDLG_ERROR_NOPICKDEF", resourceCulture); }
        }

        internal static string BTNPROPDLG_ERROR_NOJUMPDEF
        {
            get { return ResourceManager.GetString("BTNPROPDLG_ERROR_NOJUMPDEF", resourceCulture); }
        }

        internal static string NAME_ERROR_EMPTY
        {
            // UniqueNameValidator shows this text for a null name or one made only of whitespace.
            get { return ResourceManager.GetString("NAME_ERROR_EMPTY", resourceCulture); }
        }

        internal static string NAME_ERROR_TOOLONG
        {
            // This text is a String.Format pattern. UniqueNameValidator fills its {0} with the
            // maximum length, so a limit of 40 puts 40 into the message.
            get { return ResourceManager.GetString("NAME_ERROR_TOOLONG", resourceCulture); }
        }

        internal static string NAME_ERROR_INVALIDCHAR
        {
            // UniqueNameValidator shows this text when a name contains any control character, such
            // as a tab or a line break.
            get { return ResourceManager.GetString("NAME_ERROR_INVALIDCHAR", resourceCulture); }
        }

        internal static string OBJECTPROPERTIES_CAPTION
        {
            get { return ResourceManager.GetString("OBJECTPROPERTIES_CAPTION", resourceCulture); }
        }

        internal static string BUTTON_OK
        {
            get { return ResourceManager.GetString("BUTTON_OK", resourceCulture); }
        }

        internal static string BUTTON_CANCEL
        {
            get { return ResourceManager.GetString("BUTTON_CANCEL", resourceCulture); }
        }
    }
}

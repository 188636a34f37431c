/*
 * Typed parameter value that also carries an export service shortcut. The base class holds the
 * value, and the shortcut supplies the unique name and description.
 */
using Dorveren.Reporting.DataProvider;
using Torvodex.Reporting.DatabaseObjectModel.Olap;
using AlnoLix.ObjectModel;

namespace Torvodex.Olap.ObjectModel
{
    internal class Shortcut : TypedValue, IShortcut
    {
        /// <summary>
        /// The same object is also passed to the base constructor as the typed value. This field
        /// keeps it for its shortcut members.
        /// </summary>
        private Dorveren.Reporting.DataProvider.IShortcut shortcut;

        // Constructor
        public Shortcut(ExportServiceParameter _parent, Dorveren.Reporting.DataProvider.IShortcut _shortcut)
            : base(_parent, _shortcut)
        {
            shortcut = _shortcut;
        }

        public string UniqueName
        {
            get { return shortcut.UniqueName; }
        }

        public string Description
        {
            get { return shortcut.Description; }
        }
    }
}

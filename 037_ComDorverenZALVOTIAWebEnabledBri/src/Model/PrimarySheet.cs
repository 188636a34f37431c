/*
 * Holds one primary sheet read from a workbook: its title, id, category and drill profile. The
 * title and id setters reject null or empty values, and the profile is never null.
 */
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Converter;
using LansaRio.Common.Util.Error;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    public class PrimarySheet
    {
        private string _title;
        private string _sheetID;
        /// <summary>
        /// Starts non-null so Profile can be read before assignment, and the parser sets
        /// IsSelectedEnabled on the profile it assigns.
        /// </summary>
        private DrillProfile _profile = new DrillProfile();
        /// <summary>
        /// Leaves Title and SheetID null until set; the parser uses this constructor with an
        /// initializer, whose setters then run the checks.
        /// </summary>
        public PrimarySheet() { }

        /// <summary>
        /// Runs the same null or empty checks as the setters, so a sheet built this way always has
        /// a title and an id.
        /// </summary>
        public PrimarySheet(string title, string sheetID)
        {
            ArgumentHelper.CheckNotNullOrEmpty("title", title);
            ArgumentHelper.CheckNotNullOrEmpty("sheetID", sheetID);
            _title = title;
            _sheetID = sheetID;
        }
        /// <summary>
        /// The title of the primary sheet
        /// </summary>
        public string Title
        {
            get
            {
                return _title;
            }
            set
            {
                ArgumentHelper.CheckNotNullOrEmpty("Title", value);
                _title = value;
            }
        }
        /// <summary>
        /// The category of the primary sheet
        /// </summary>
        public Category Category { get; set; }
        /// <summary>
        /// The id of the primary sheet
        /// </summary>
        public string SheetID
        {
            get
            {
                return _sheetID;
            }
            set
            {
                ArgumentHelper.CheckNotNullOrEmpty("SheetID", value);
                _sheetID = value;
            }
        }
        /// <summary>
        /// The profile of the primary sheet
        /// </summary>
        public DrillProfile Profile
        {
            get
            {
                return _profile;
            }
            set
            {
                // Null is rejected so callers can write through Profile without a null check.
                ArgumentHelper.CheckNotNull("Profile", value);
                _profile = value;
            }
        }
    }
}

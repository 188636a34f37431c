using LansaRio.Common.Util.Error;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// A worksheet name and whether it is to be recalculated. The name setter uses CheckNotEmpty
    /// only, unlike the not-null-or-empty checks used elsewhere.
    /// </summary>
    public class ExcelWorksheet
    {
        private string _name;
        /// <summary>
        /// The name of the sheet
        /// </summary>
        public string Name
        {
            get
            {
                return _name;
            }
            set
            {
                ArgumentHelper.CheckNotEmpty("Name", value);
                _name = value;
            }
        }
        /// <summary>
        /// A value to indicate whether this sheet will be recalculated or not.
        /// </summary>
        public bool IsSelectedToExceute { get; set; }
    }
}

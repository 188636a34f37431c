namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// Output settings for a sheet or drill node. IsSelectedEnabled is decided by the category at
    /// load time; the other flags are for the user to choose.
    /// </summary>
    public class DrillProfile
    {
        /// <summary>
        /// The enabled types of outputcontent
        /// </summary>
        public OutputContent EnabledOutputContents { get; set; }
        /// <summary>
        /// A value to indcate whether this setting is selected of not to output worksheet
        /// </summary>
        public bool OutputWorkSheet { get; set; }
        /// <summary>
        /// A value to indcate whether this setting is selected of not to output word file
        /// </summary>
        public bool OutputDocument { get; set; }
        /// <summary>
        /// A value to indcate whether this setting is selected of not to output cube
        /// </summary>
        public bool OutputCube { get; set; }
        /// <summary>
        /// A value to indcate whether this setting is selected of not to output chart
        /// </summary>
        public bool OutputChart { get; set; }
        /// <summary>
        /// A value to indicate whether this node is selected of not in DrillPath, the default value is false.
        /// </summary> 
        public bool IsSelected { get; set; }
        /// <summary>
        /// A value to indicate whether a node is enabled of not in DrillPath. It can't be changed by user. It depends on the VISION DB.
        /// </summary>
        public bool IsSelectedEnabled { get; set; }
    }
}

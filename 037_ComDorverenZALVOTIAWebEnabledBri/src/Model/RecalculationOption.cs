using System.Collections.Generic;
using LansaRio.Common.Util.Error;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// Everything needed to recalculate a workbook: the login, prompts, primary sheets, drill
    /// paths, the selected path and the output formats.
    /// </summary>
    public class RecalculationOption
    {
        // The user name used to login the Vision
        private string _visionUser;
        // The password used to login the Vision
        private string _visionPassword;
        // The prompts list
        private readonly List<Prompt> _prompts = new List<Prompt>();
        // The drill path list
        private readonly List<DrillPath> _drillPaths = new List<DrillPath>();
        // The primary sheets list
        private readonly List<PrimarySheet> _primarySheets = new List<PrimarySheet>();
        // The index of the selected drillpath, default is -1, which means no drill path has been added yet.
        private int _selectedDrillPathIndex = -1;
        /// <summary>
        /// Construct an instance of RecalculationOption, but the user name and password will be set to <code>null</code> value. It might cause the null pointer exception.
        /// </summary>
        public RecalculationOption()
        {
            // These defaults are set only here; the constructor that takes the login calls this
            // constructor so that it gets them too.
            ExtractPrimarySheet = true;
            OutputFormats = OutputFormat.PDF;
        }

        /// <summary>
        /// Construct an instance of RecalculationOption
        /// </summary>
        /// <param name="visionUser">The user name</param>
        /// <param name="visionPassword">The password</param>
        public RecalculationOption(string visionUser, string visionPassword) : this()
        {
            ArgumentHelper.CheckNotNullOrEmpty("visionUser", visionUser);
            ArgumentHelper.CheckNotNull("visionPassword", visionPassword);
            _visionUser = visionUser;
            _visionPassword = visionPassword;
        }
        /// <summary>
        /// A value to indicate whether to extract the primary sheet or not, the default value is <code>true</code>
        /// </summary>
        public bool ExtractPrimarySheet { get; set; }
        /// <summary>
        /// A value to indicate whether to output the content as a table.
        /// </summary>
        public bool OutputContentTable { get; set; }
        /// <summary>
        /// The index of the selected drillpath, the default value is -1; it becomes 0 when the first drill path is added.
        /// </summary>
        public int SelectedDrillPathIndex
        {
            get
            {
                return _selectedDrillPathIndex;
            }
            // Any value is accepted, with no check against the number of drill paths.
            set
            {
                _selectedDrillPathIndex = value;
            }
        }
        /// <summary>
        /// Indicates which formats will be excuted.
        /// </summary>
        public OutputFormat OutputFormats { get; set; }
        /// <summary>
        /// The user name used to login the Vision
        /// </summary>
        public string VisionUser
        {
            get
            {
                return _visionUser;
            }
            set
            {
                ArgumentHelper.CheckNotNullOrEmpty("VisionUser", value);
                _visionUser = value;
            }
        }
        /// <summary>
        /// The password used to login the Vision
        /// </summary>
        public string VisionPassword
        {
            get
            {
                return _visionPassword;
            }
            set
            {
                ArgumentHelper.CheckNotNull("VisionPassword", value);
                _visionPassword = value;
            }
        }
        /// <summary>
        /// The prompts used to filter the result.
        /// </summary>
        public Prompt[] Prompts
        {
            get
            {
                return _prompts.ToArray();
            }
            // Unlike the other setters, this one adds items straight to the list, so null prompts
            // are not rejected.
            set
            {
                ArgumentHelper.CheckNotNull("Prompts", value);
                _prompts.Clear();
                foreach (Prompt prompt in value)
                {
                    _prompts.Add(prompt);
                }
            }
        }

        /// <summary>
        /// All the drill paths
        /// </summary>
        public DrillPath[] DrillPaths
        {
            get
            {
                return _drillPaths.ToArray();
            }
            set
            {
                ArgumentHelper.CheckNotNull("DrillPaths", value);
                _drillPaths.Clear();
                foreach (DrillPath path in value)
                {
                    AddDrillPath(path);
                }
            }
        }
        /// <summary>
        /// All the primary sheets
        /// </summary>
        public PrimarySheet[] PrimarySheets
        {
            get
            {
                return _primarySheets.ToArray();
            }
            set
            {
                ArgumentHelper.CheckNotNull("PrimarySheets", value);
                _primarySheets.Clear();
                foreach (PrimarySheet primarySheet in value)
                {
                    AddPrimarySheet(primarySheet);
                }
            }
        }
        /// <summary>
        /// Add a prompt.
        /// </summary>
        /// <param name="prompt">A prompt.</param>
        public void AddPrompt(Prompt prompt)
        {
            ArgumentHelper.CheckNotNull("prompt", prompt);
            _prompts.Add(prompt);
        }
        /// <summary>
        /// Add a drill path.
        /// </summary>
        /// <param name="drillPath">A drill path.</param>
        public void AddDrillPath(DrillPath drillPath)
        {
            ArgumentHelper.CheckNotNull("drillPath", drillPath);
            _drillPaths.Add(drillPath);
            // Only the first path added sets the index to 0, and the DrillPaths setter does not
            // reset it. For example, with the index at 2 and then one path assigned, the index
            // stays 2.
            if (SelectedDrillPathIndex == -1)
            {
                SelectedDrillPathIndex = 0;
            }
        }
        /// <summary>
        /// Add a primary sheet.
        /// </summary>
        /// <param name="primarySheet">A primary sheet.</param>
        public void AddPrimarySheet(PrimarySheet primarySheet)
        {
            ArgumentHelper.CheckNotNull("primarySheet", primarySheet);
            _primarySheets.Add(primarySheet);
        }
    }
}

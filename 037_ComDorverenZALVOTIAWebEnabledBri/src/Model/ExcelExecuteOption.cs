using System.Collections.Generic;
using LansaRio.Common.Util.Error;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// Settings for recalculating an Excel file: the login, the execution flag and the chosen
    /// worksheets.
    /// </summary>
    public class ExcelExecuteOption
    {
        // The user name used to login the Vision
        private string _visionUser;
        // The password used to login the Vision
        private string _visionPassword;
        // The cached worksheets
        private readonly List<ExcelWorksheet> _worksheets = new List<ExcelWorksheet>();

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
        /// A flag to control the ExcelAddInServer to decide how to execute the excel file recalculation.
        /// </summary>
        public ExcelExecuteFlag ExecuteFlag { get; set; }
        /// <summary>
        /// The worksheets which are pre-extracted from the Excel file.
        /// </summary>
        public ExcelWorksheet[] Worksheets
        {
            // Returns a copy, so changing the array does not change the stored list.
            get
            {
                return _worksheets.ToArray();
            }
            // Replaces the whole list; a null entry makes AddWorksheet throw partway, leaving the
            // worksheets added so far.
            set
            {
                ArgumentHelper.CheckNotNull("Worksheets", value);
                _worksheets.Clear();
                foreach (ExcelWorksheet worksheet in value)
                {
                    AddWorksheet(worksheet);
                }
            }
        }
        public void AddWorksheet(ExcelWorksheet worksheet)
        {
            ArgumentHelper.CheckNotNull("worksheet", worksheet);
            _worksheets.Add(worksheet);
        }
    }
}

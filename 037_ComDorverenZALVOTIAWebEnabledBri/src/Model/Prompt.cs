using LansaRio.Common.Util.Error;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// The prompt
    /// </summary>
    public class Prompt
    {
        private string _code;

        public Prompt()
        {
            FilterFrom = string.Empty;
            FilterTo = string.Empty;
        }

        public Prompt(string code)
        {
            ArgumentHelper.CheckNotNullOrEmpty("code", code);
            _code = code;
        }
        /// <summary>
        /// The code of the prompt
        /// </summary>
        public string Code
        {
            get
            {
                return _code;
            }
            set
            {
                ArgumentHelper.CheckNotNullOrEmpty("Code", value);
                _code = value;
            }
        }

        /// <summary>
        /// The description of the prompt
        /// </summary>
        public string Description { get; set; }
        /// <summary>
        /// The value of FROM.
        /// </summary>
        public string FilterFrom { get; set; }
        /// <summary>
        /// The value of TO.
        /// </summary>
        public string FilterTo { get; set; }
        /// <summary>
        /// Indicate whether needs the user to input or not.
        /// </summary>
        public bool IsMandatory { get; set; }
    }
}

using LansaRio.Common.Util.Error;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// A named drill path with its root tree node. Code and MacroID reject null or empty values,
    /// but the default constructor leaves both null.
    /// </summary>
    public class DrillPath
    {
        private string _code;
        private string _macroID;
        /// <summary>
        /// Starts with an empty node, so TreeNode is never null even for a path with no tree
        /// entries.
        /// </summary>
        private DrillPathNode _treeNode = new DrillPathNode();

        /// <summary>
        /// Construct a default <code>DrillPath</code>.
        /// </summary>
        public DrillPath() { }

        /// <summary>
        /// Construct a <code>DrillPath</code> with specified argument.
        /// </summary>
        /// <param name="code">The code of a <code>DrillPath</code></param>
        public DrillPath(string code)
        {
            ArgumentHelper.CheckNotNullOrEmpty("code", code);
            _code = code;
        }

        /// <summary>
        /// The code of the DrillPath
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
        /// The description of the DrillPath
        /// </summary>
        public string Description { get; set; }
        /// <summary>
        /// How many times this DrillPath has been used.
        /// </summary>
        public string TimeTaken { get; set; }
        /// <summary>
        /// Who last changed this DrillPath
        /// </summary>
        public string ModifiedBy { get; set; }
        /// <summary>
        /// The tree data
        /// </summary>
        public DrillPathNode TreeNode
        {
            get
            {
                return _treeNode;
            }
            // Null is rejected, so a path always has a root node object.
            set
            {
                ArgumentHelper.CheckNotNull("TreeNode", value);
                _treeNode = value;
            }
        }
        /// <summary>
        /// The id of the drill path
        /// </summary>
        public string MacroID
        {
            get
            {
                return _macroID;
            }
            set
            {
                ArgumentHelper.CheckNotNullOrEmpty("MacroID", value);
                _macroID = value;
            }
        }
    }
}

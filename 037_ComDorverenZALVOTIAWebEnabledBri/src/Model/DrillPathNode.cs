using System.Collections.Generic;
using System.Xml.Serialization;
using LansaRio.Common.Util.Error;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// A node in a drill path tree. Parent links are kept by AddChildNode and cleared by the
    /// Children setter.
    /// </summary>
    public class DrillPathNode
    {
        private string _text;
        private string _sheetID;
        // The child nodes
        private readonly List<DrillPathNode> _children = new List<DrillPathNode>();
        private DrillProfile _profile = new DrillProfile();

        public DrillPathNode() { }

        public DrillPathNode(string text, string sheetID)
        {
            ArgumentHelper.CheckNotNullOrEmpty("text", text);
            ArgumentHelper.CheckNotNullOrEmpty("sheetID", sheetID);
            _text = text;
            _sheetID = sheetID;
        }
        /// <summary>
        /// Not serialized, because a back link to the parent would create a cycle; it must be
        /// rebuilt when the tree is read back.
        /// </summary>
        [XmlIgnore]
        public DrillPathNode Parent { get; set; }
        /// <summary>
        /// The category of the node
        /// </summary>
        public Category Category { get; set; }
        /// <summary>
        /// The title of the node
        /// </summary>
        public string Text
        {
            get
            {
                return _text;
            }
            set
            {
                ArgumentHelper.CheckNotNullOrEmpty("Text", value);
                _text = value;
            }
        }
        /// <summary>
        /// The id of the node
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
        /// The profile of this node
        /// </summary>
        public DrillProfile Profile
        {
            get
            {
                return _profile;
            }
            set
            {
                ArgumentHelper.CheckNotNull("Profile", value);
                _profile = value;
            }
        }
        /// <summary>
        /// The children of this node
        /// </summary>
        public DrillPathNode[] Children
        {
            // Returns a copy, so children are only added through AddChildNode, which also sets
            // Parent.
            get
            {
                return _children.ToArray();
            }
            set
            {
                ArgumentHelper.CheckNotNull("Children", value);

                // Old children lose their parent link before the list is replaced.
                foreach (DrillPathNode node in _children)
                {
                    node.Parent = null;
                }
                _children.Clear();

                foreach (DrillPathNode node in value)
                {
                    AddChildNode(node);
                }
            }
        }
        /// <summary>
        /// Add a child node to this node
        /// </summary>
        /// <param name="child"></param>
        public void AddChildNode(DrillPathNode child)
        {
            ArgumentHelper.CheckNotNull("child", child);
            // A node that already belongs to another parent is not removed from it, only given
            // this new Parent.
            child.Parent = this;
            _children.Add(child);
        }
        /// <summary>
        /// Add a list of child nodes to this node
        /// </summary>
        /// <param name="children"></param>
        public void AddChildNodes(List<DrillPathNode> children)
        {
            ArgumentHelper.CheckNotNull("children", children);
            foreach (DrillPathNode child in children)
            {
                AddChildNode(child);
            }
        }
    }
}

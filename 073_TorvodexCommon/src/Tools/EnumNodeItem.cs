/*
 * A node item with a fixed label: the base gets no name function, and the lambda set here returns
 * itemName whatever the value is.
 */
namespace Torvodex.Common.Tools
{
    public sealed class EnumNodeItem<T> : NodeItem<T> where T : struct
    {
        private string name;
        public EnumNodeItem(T itemValue, string itemName)
            : base(itemValue, null)
        {
            name = itemName;
            getName = v => name;
        }    
    }
}

/*
 * List-style lookup result: column headings with widths, and rows made of a filter code plus
 * display values. AthenaAFLFactory builds it for dynamic lists and for superfield lists.
 */
using System.Collections.Generic;
using Agora.Engine;

namespace Agora.Athena.AutoFilterLookups.AutoFilterLookupResults
{
    public class AthenaAFLListColumn
    {
        private int _width;
        private string _description;
        
        public AthenaAFLListColumn(string description, int width)
        {
            _width = width;
            _description = description;
        }
        
        public int Width { get { return (_width); } }
        
        public string Description { get { return (_description); } }
    }
    
    public class AthenaAFLListItem
    {
        private string[] _values;
        private string _filterCode;

        /// <summary>
        /// The values array is kept as given; with superfield lists, it holds code then
        /// description, matching the two fixed columns.
        /// </summary>
        public AthenaAFLListItem(string filterCode, string [] values)
        {
            _values = values;
            _filterCode = filterCode;
        }

        public string FilterCode { get { return (_filterCode); } }
        
        public string[] Values { get { return (_values); } }
    }
    
    public class AthenaAFLDynamicListResult : AthenaAFLResult
    {
        /// <summary>
        /// Both lists start empty and can only be filled through the getters.
        /// </summary>
        private List<AthenaAFLListColumn> _columns = new List<AthenaAFLListColumn>();
        private List<AthenaAFLListItem> _items = new List<AthenaAFLListItem>();

        public AthenaAFLDynamicListResult() : base(csDtoLookup.LS_LOOKUP_CATEGORY.IS_DYNAMIC_LIST) 
        { 
        }

        public List<AthenaAFLListColumn> Columns { get { return (_columns); } }

        public List<AthenaAFLListItem> Items { get { return (_items); } }
    }
}

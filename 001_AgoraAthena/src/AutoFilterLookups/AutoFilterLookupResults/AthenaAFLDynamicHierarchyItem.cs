/*
 * Holds one node of a lookup hierarchy and loads its children on demand. Expand runs a SQL query
 * for rows whose Parent equals this node's ChildCode and reads every result page into Children.
 * Find searches those children by the last path segment of their FilterCode. After a successful
 * load, further Expand calls do nothing, and Expand(filterCode, ...) chains the load and the
 * search so callers can walk a path one segment at a time.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using Agora.Engine;
using Agora.Gateway;
using csAgora = Agora.Gateway.csAgora;

namespace Agora.Athena.AutoFilterLookups.AutoFilterLookupResults
{
    public class AthenaAFLDynamicHierarchyItem
    {
        private csDtoLookupHierarchyListItem.LS_LOOKUP_HIERARCHY_ITEM_CATEGORY _category;
        private string _childCode;
        private string _filtercode;
        private string _parentCode;
        private string _description;
        private int _ID;
        private int _parentID;
        private int _depth;
        private List<AthenaAFLDynamicHierarchyItem> _children;
        private bool _expanded;
   
        public AthenaAFLDynamicHierarchyItem()
        {
            _children = new List<AthenaAFLDynamicHierarchyItem>();
            _expanded = false;
        }

        public csDtoLookupHierarchyListItem.LS_LOOKUP_HIERARCHY_ITEM_CATEGORY Category { get { return(_category); } set { _category = value; } }

        public string Description { get { return (_description); } set { _description = value; } }

        public string ParentCode { get { return (_parentCode); }  set { _parentCode = value; } }

        public string FilterCode { get { return (_filtercode); } set { _filtercode = value; } }

        public string ChildCode { get { return (_childCode); } set { _childCode = value; } }

        public int Depth { get { return (_depth); } set { _depth = value; } }

        public int ID { get { return (_ID); } set { _ID = value; } }

        public int ParentID { get { return (_parentID); } set { _parentID = value; } }

        /// <summary>
        /// Returns the first child whose FilterCode ends with a backslash followed by the code. For
        /// example, "\A\B" matches "B" but not "AB". It throws when nothing matches, which includes
        /// the empty list left by a failed load.
        /// </summary>
        public AthenaAFLDynamicHierarchyItem Find(string filterCode)
        {
            for (int i = 0; i < _children.Count; i++)
            {
                if (_children[i].FilterCode.EndsWith("\\" + filterCode))
                {
                    return(_children[i]);
                }
            }

            throw new Exception("Item Not Found");
        }

        public bool HasBeenExpaned { get { return(_expanded); } }

        /// <summary>
        /// Loads the children if that has not happened yet, then returns the matching child. A
        /// failed load is swallowed inside Expand, so it shows up here as the "Item Not Found"
        /// exception.
        /// </summary>
        public AthenaAFLDynamicHierarchyItem Expand(string filterCode,csAgora oAgora,string lookupCode,string productCode,string tableCode)
        {
            Expand(oAgora,lookupCode, productCode, tableCode);
         
            return(Find(filterCode));
        }

        public void Expand(csAgora oAgora,string lookupCode,string productCode,string tableCode)
        {
            if (_expanded) return;

            // The flag is set before the query and cleared again if the load fails, so a later
            // call retries it.
            _expanded = true;

            try
            {
                _children.Clear();
           
                csDtoRecordSet list = new csDtoRecordSet();
                // Single quotes in the child code are doubled and a null code is queried as empty.
                // The selected columns map to Value indices 0 to 4: Code, Description, Other,
                // Child, Parent.
                string code = "SET LOOKUPCODE [" + lookupCode + "] SELECT [Code],[Description],[Other],[Child],[Parent] FROM [" + productCode+"."+tableCode+"] WHERE [Parent]='" + (_childCode ?? "").Replace("'", "''") + "'";
               
                Boolean more = true;

                csDtoQueryFeedBackList feedback = oAgora.Fenteno.Query.ExecuteSQL(code, ref list);
                
                // A null feedback or one with items counts as failure; the throw lands in the
                // catch below, which resets the node.
                if (feedback == null) throw new Exception("No Data Returned");
            
                if (feedback.Item != null) throw new Exception(feedback.Item[0].UserMessage);
                
                int i;
                AthenaAFLDynamicHierarchyItem item;

                // Rows are added only in a pass where more is true, and the loop stops after the
                // page marked LastPage. When PageGet reports more as false, the loop waits one
                // second and requests the page after list.Page.No again.
                while (true)
                {
                    if (more == true)
                    {
                        for (i = 0; i < list.Item.Length; i++)
                        {
                            item = new AthenaAFLDynamicHierarchyItem();
                            // Each child sits one level below this node, has its Parent set to
                            // this node's ChildCode, and takes its code, description and child
                            // code from columns 0, 1 and 3.
                            item.Category = default(csDtoLookupHierarchyListItem.LS_LOOKUP_HIERARCHY_ITEM_CATEGORY);
                            item.ChildCode = list.Item[i].Value[3].ToString();
                            item.Depth = _depth + 1;
                            item.Description = (string)list.Item[i].Value[1];
                            item.FilterCode = (string)list.Item[i].Value[0];
                            item.ParentCode = _childCode;
                            _children.Add(item);
                        }
                        if (list.Page.LastPage == true) break;
                    }
                
                    feedback = oAgora.Fenteno.Query.PageGet(list.Page.Handle, list.Page.No + 1, ref list, ref more);

                    if (feedback == null) throw new Exception("No Data Returned");

                    if (feedback.Item != null)  throw new Exception(feedback.Item[0].UserMessage);
                 
                    if (more == false)
                    {
                        Thread.Sleep(1000);
                    }
                }
            }

            catch(Exception)
            {
                _children.Clear();
                _expanded = false;
            }
        }

        public List<AthenaAFLDynamicHierarchyItem> Children { get { return (_children); } }
    }
}

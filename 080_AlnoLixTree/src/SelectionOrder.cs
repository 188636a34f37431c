/*
 * Pairs a property name with a sort direction and renders them as a sort fragment: the name after
 * DataObjectBase.WC_PREFIX, followed by ASC or DESC.
 */
namespace AlnoLix.Tree
{
    /// <summary>
    /// Description of SelectionOrder.
    /// </summary>
    public class SelectionOrder
    {
        private string m_PropertyName = string.Empty;
        private bool m_Ascending = true;

        public SelectionOrder(string propertyName, bool bAscending)
        {
            m_PropertyName = propertyName;
            m_Ascending = bAscending;
        }

        public string PropertyName
        {
            get { return m_PropertyName; }
        }

        public bool Ascending
        {
            get { return m_Ascending; }
        }

        public override string ToString()
        {
            string str = string.Empty;
            // An empty name yields an empty string, so no sort fragment is produced; for example,
            // ("Title", false) gives WC_PREFIX + "Title DESC".
            if (m_PropertyName.Length > 0)
            {
                str = AlnoLix.Tree.DataObjectBase.WC_PREFIX + m_PropertyName;
                if (m_Ascending)
                {
                    str += " ASC";
                }
                else
                {
                    str += " DESC";
                }
            }
            return str;
        }
    }
}

/*
 * Presents a read-only snapshot of an older SsoPropertyDefinitionSet version. RefreshMember copies
 * ID, Name and Description from a history row, and each getter first calls GetMembers when Loaded
 * is false, then returns the stored field. Any failure during that load or read is rethrown
 * wrapped in COMTreeException. No property has a setter.
 */
using System;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using AlnoLix.ServerLibrary;

namespace FendeZo
{
    /// <summary>
    /// SsoPropertyDefinitionSetHistory containing an old version of SsoPropertyDefinitionSet 
    /// </summary>
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [Guid("cf59ac9f-df01-469a-8523-8e054f08d0e9")]
    [Description("SsoPropertyDefinitionSetHistory containing an old version of SsoPropertyDefinitionSet ")]
    public class SsoPropertyDefinitionSetHistory : HistoryBase 
    {
        private Guid m_ID;
        private string m_Name;
        private string m_Description;

        /// <summary>
        /// The history item receives the Root and the owning data object directly, rather than a
        /// parent collection.
        /// </summary>
        internal SsoPropertyDefinitionSetHistory(Root root, DataObjectBase Parent) : base(root,Parent) {}

        /// <summary>
        /// ID is passed to DWConvertion.ToGuid as the raw column value, not its string form. Name
        /// must be a non-null string, while a DBNull Description becomes null.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_Name = (string) dr["Name"];
            if (!(dr["Description"] is DBNull))
                m_Description = (string) dr["Description"];
            else
                m_Description = null;
        }

        /// <summary>
        /// ID of the object
        /// </summary>
        [Description("ID of the object")]
        [DispId(100)]
        public string ID 
        {
            get 
            {		
                try 
                {
                    // Members are fetched on demand at the first read while Loaded is false.
                    if (!Loaded)
                        GetMembers();

                    return m_ID.ToString();
                }
                catch (Exception exc) 
                {
                    throw new COMTreeException(exc);
                }
            }
        }

        /// <summary>
        /// Unique name of the property definition set
        /// </summary>
        [Description("Unique name of the property definition set")]
        [DispId(110)]
        public string Name 
        {
            get 
            {		
                try 
                {
                    if (!Loaded)
                        GetMembers();

                    return m_Name;
                }
                catch (Exception exc) 
                {
                    throw new COMTreeException(exc);
                }
            }
        }

        /// <summary>
        /// Decription of the property set
        /// </summary>
        [Description("Decription of the property set")]
        [DispId(120)]
        public string Description 
        {
            get 
            {		
                try 
                {
                    if (!Loaded)
                        GetMembers();

                    return m_Description;
                }
                catch (Exception exc) 
                {
                    throw new COMTreeException(exc);
                }
            }
        }
    }
}

/*
 * Attribute for enum fields that attaches a string ID to a field; the ID is stored at construction
 * and read back through the ID property.
 */
using System;

namespace FendeZo
{
    [Serializable]
    [AttributeUsage(AttributeTargets.Field)]
    [System.Runtime.InteropServices.ComVisible(false)]
    public class EnumMetaIdentificationAttribute : Attribute
    {
        private String id; // unique


        public EnumMetaIdentificationAttribute(String ID)
        {
            this.id = ID;
        }

        #region Properties

        public String ID
        {
            get { return this.id; }
        }

        #endregion Properties
    }
}

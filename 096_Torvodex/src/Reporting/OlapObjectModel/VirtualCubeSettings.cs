/*
 * Holds the settings of a virtual cube. Every cube setting is an auto-property that can be set
 * freely and keeps its type's default value until assigned, while Virtual is fixed to true.
 */
using System.Xml;

namespace Torvodex.Reporting.OlapObjectModel
{
    internal class VirtualCubeSettings : IPureCubeSettings
    {

        #region IPureCubeSettings Members

        public bool Accessible
        {
            get;
            set;
        }

        public XmlDocument DefaultView
        {
            get;
            set;
        }

        public bool UseValueCache
        {
            get;
            set;
        }

        public bool UseAttributeCache
        {
            get;
            set;
        }

        public CacheMode DimensionCacheMode
        {
            get;
            set;
        }

        public string RefreshMode
        {
            get;
            set;
        }

        #endregion

        #region IVirtualCubeSettings Members

        public bool Virtual
        {
            // Has no setter, so this object always reports itself as virtual whatever the other
            // settings hold.
            get { return true; }
        }

        #endregion
    }
}

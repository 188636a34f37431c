/*
 * Carries top navigation data: the navigation nodes, the application entries, the current site
 * name and the IsCurrentSharepointApp flag.
 */
using System;
using System.Collections.Generic;

namespace Dorveren.ElmeRio.Core.Impl.Common
{
    public class TopNavInfo
    {
        /// <summary>
        /// Both lists and the site name start out empty rather than null, so readers need no null
        /// checks unless a setter assigns null.
        /// </summary>
        private List<NavNodeInfo> navInfos = new List<NavNodeInfo>();
        private String currentSiteName = String.Empty;
        private Boolean isCurrentSharepointApp = false;
        private List<ApplicationInfo> appInfos = new List<ApplicationInfo>();

        public TopNavInfo()
        {
        }

        public List<ApplicationInfo> AppInfos
        {
            get { return appInfos; }
            set { appInfos = value; }
        }
        public List<NavNodeInfo> NavInfos
        {
            get { return navInfos; }
            set { navInfos = value; }
        }
        public Boolean IsCurrentSharepointApp
        {
            get { return isCurrentSharepointApp; }
            set { isCurrentSharepointApp = value; }
        }
        public String CurrentSiteName
        {
            get { return currentSiteName; }
            set { currentSiteName = value; }
        }
    }
}

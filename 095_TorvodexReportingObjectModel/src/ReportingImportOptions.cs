/*
 * Extends the import options with a content package and two lists of variable names to skip on
 * import, one for global and one for report variables. Names are upper-cased both when added and
 * when looked up, so matching ignores case, and each list is created only on the first ignore call
 * for it.
 */
#region using directives

using System;
using System.Collections.Generic;

using Torvodex.Reporting.Common;
using Torvodex.Common.ObjectModel;
using AlnoLix.ObjectModel;

#endregion

namespace Torvodex.Reporting.ObjectModel
{
    public sealed class ReportingImportOptions : ImportOptions
    {
        #region fields
        private List<string> _globalVars;
        private List<string> _reportVars;
        #endregion

        #region properties
        public IContentPackage ContentPackage { get; set; }
        #endregion
        
        #region Functions
        public void IgnoreGlobalVariable(string uniqueName)
        {
            if(_globalVars == null)
            {
                _globalVars = new List<string>();
            }
            
            // ToUpper uses the current culture and throws on a null name; for example "Region" and
            // "REGION" end up as the single entry "REGION".
            uniqueName = uniqueName.ToUpper();
            if(!_globalVars.Contains(uniqueName))
            {
                _globalVars.Add(uniqueName);
            }
        }
        
        public void IgnoreReportVariable(string uniqueName)
        {
            if(_reportVars == null)
            {
                _reportVars = new List<string>();
            }
            
            uniqueName = uniqueName.ToUpper();
            
            if(!_reportVars.Contains(uniqueName))
            {
                _reportVars.Add(uniqueName);
            }
        }
        
        public bool IsGlobalVariableIgnored(string uniqueName)
        {
            // No ignore call yet means nothing is ignored, so false is returned without creating
            // the list.
            if(_globalVars == null)
            {
                return false;
            }
            
            return _globalVars.Contains(uniqueName.ToUpper());
        }

        public bool IsReportVariableIgnored(string uniqueName)
        {
            if(_reportVars == null)
            {
                return false;
            }
            
            return _reportVars.Contains(uniqueName.ToUpper());
        }
        #endregion
    }
}

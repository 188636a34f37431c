/*
 * Maps a legacy tree-category value onto the Category enum by its string name, and logs and wraps
 * any name that cannot be matched.
 */
using System;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using LsAgEx10p1;
using LansaRio.Common.Util.Logging;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Converter {
    internal class CategoryConverter {
        private static ISSLog s_log = new SSLog(typeof(CategoryConverter));

        internal static Category ConvertToCategory(LS_ALERT_EXEC_TREE_CATEGORY legacyCategory) {
            string value = System.ComponentModel.TypeDescriptor.GetConverter(legacyCategory).ConvertToString(legacyCategory);
            try {
                // The parse ignores case, so a name that differs only in letter case still maps; a
                // name with no match becomes a CategoryParseException carrying the text.
                return (Category) Enum.Parse(typeof (Category), value, true);
            } catch (Exception e) {
                s_log.Error(e);
                throw new CategoryParseException(value, e);
            }
        }
    }
}

/*
 * Turns a text value into the OutputContent enum, treating null or empty input as NONE and
 * wrapping parse failures.
 */
using System;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using LansaRio.Common.Util.Logging;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Converter {
    internal class OutputContentConverter {
        private static ISSLog s_log = new SSLog(typeof(OutputContentConverter));

        internal static OutputContent ConvertToOutputContent(string value) {
            if (string.IsNullOrEmpty(value)) {
                return OutputContent.NONE;
            }
            try {
                // Unlike the category conversion, this parse is case-sensitive, so a differently
                // cased name fails and is rethrown as an OutputContentParseException.
                return (OutputContent)Enum.Parse(typeof(OutputContent), value);
            } catch (Exception e) {
                s_log.Error(e);
                throw new OutputContentParseException(value, e);
            }

        }
    }
}

/*
 * Serializes a special report-load request into parameter XML: first the report reference, then
 * point-of-view, list-view and variable selections parsed from an '&'-separated query string, then
 * optional write-back position/value pairs. The constructor only stores its arguments; all parsing
 * happens when OnWriteParametersNodeChildren runs, so a malformed query throws
 * ApplicationException at serialization time, not at construction. Text values pass through
 * WriteParameterTag, which URL-decodes and XML-escapes, or through WriteCDataParameterTag, which
 * URL-decodes and wraps the text in CDATA. Both helpers read HttpContext.Current, so serialization
 * needs an active HTTP request.
 */
using System;
using System.Security;
using System.Text;
using System.Web;

namespace Torvodex.onVision.WebServices.Commands
{
    /// <summary>
    /// LoadReport command
    /// </summary>
    public class LoadReportSpecialCommand : InstanceDependantCommand
    {
        private readonly string m_strReportGuid = string.Empty;
        private readonly string m_query;
        /// <summary>
        /// These are parallel arrays: the name at index i pairs with the value at the same index.
        /// They are used only when both are non-null and of equal length.
        /// </summary>
        private readonly string[] m_writeBackNames;
        private readonly string[] m_writeBackValues;

        /// <summary>
        /// Constructor
        /// </summary>
        public LoadReportSpecialCommand(string reportGuid, string query, 
            string[] writeBackNames, string[] writeBackValues)
        {
            m_sCommandId = "LoadReportSpecial";
            m_strReportGuid = reportGuid;
            m_query = query;
            m_writeBackNames = writeBackNames;
            m_writeBackValues = writeBackValues;
        }

        /// <summary>
        /// Writes &lt;tag&gt;value&lt;/tag&gt;, decoding URL escapes first and XML-escaping
        /// afterwards. The order matters: an encoded '%3C' becomes '&lt;' and must then be escaped
        /// to '&amp;lt;' to keep the XML well formed.
        /// </summary>
        protected void WriteParameterTag(ref StringBuilder buffer, string sTagName, string sTagValue)
        {
            string sDecodedValue = HttpContext.Current.Server.UrlDecode(sTagValue);
            string sValue = SecurityElement.Escape(sDecodedValue);
            buffer.Append("<"); buffer.Append(sTagName); buffer.Append(">");
            buffer.Append(sValue);
            buffer.Append("</"); buffer.Append(sTagName); buffer.Append(">");
        }

        /// <summary>
        /// Writes the value inside a CDATA section instead of escaping it, treating a null decode
        /// result as empty. Any ']]&gt;' in the value would close the section early, so it is split
        /// across two sections: 'a]]&gt;b' becomes '&lt;![CDATA[a]]]]&gt;&lt;![CDATA[&gt;b]]&gt;',
        /// which reads back as 'a]]&gt;b'.
        /// </summary>
        private void WriteCDataParameterTag(ref StringBuilder buffer, string sTagName, string sTagValue)
        {
            string sDecodedValue = HttpContext.Current.Server.UrlDecode(sTagValue) ?? string.Empty;
            buffer.Append("<"); buffer.Append(sTagName); buffer.Append(">");
            buffer.Append("<![CDATA[");
            buffer.Append(sDecodedValue.Replace("]]>", "]]]]><![CDATA[>"));
            buffer.Append("]]>");
            buffer.Append("</"); buffer.Append(sTagName); buffer.Append(">");
        }

        /// <summary>
        /// Serializes the Command Tag's child nodes to xml string.
        /// </summary>
        /// <returns></returns>
        override protected void OnWriteParametersNodeChildren(ref StringBuilder buffer)
        {
            base.OnWriteParametersNodeChildren(ref buffer);

            // The report reference is tried as a GUID; a parse failure is swallowed and simply
            // leaves valueIsGuid false.
            Guid id = Guid.Empty;
            bool valueIsGuid = false;
            try
            {
                if (!String.IsNullOrEmpty(m_strReportGuid))
                {
                    id = new Guid(m_strReportGuid);
                    valueIsGuid = true;
                }
            }
            catch
            {
            }

            // Both elements are always written, but only one gets content. A parsable GUID goes in
            // report_guid, and any other text, such as a unique name, goes in report_uniquename.
            // An empty or null reference leaves both elements without content.
            buffer.Append("<report_guid>");
            if (valueIsGuid)
            {
                buffer.Append(SecurityElement.Escape(m_strReportGuid));
            }

            buffer.Append("</report_guid>");

            buffer.Append("<report_uniquename>");
            if (!valueIsGuid)
            {
                buffer.Append(SecurityElement.Escape(m_strReportGuid));
            }
            buffer.Append("</report_uniquename>");

            String ctx;
            String query = m_query;
            // The query is split on '&' only, keeping empty segments, so that character cannot
            // appear inside a value; the list view case below uses '/AND/' to carry it.
            String[] pairs = query.Split(new String[] { "&" },
                                         StringSplitOptions.None);
            String[] values = null;
            char[] keyvaluepair = new char[] { '=' };
            // Scanning starts at index 1, so the first segment is never examined. Each recognized
            // name segment must be immediately followed by its matching selection or value
            // segment, and the two are consumed together; a name segment at the end or followed by
            // anything else throws. Unrecognized segments are skipped one at a time. Example:
            // 'x&POVName=P&POVSelection=S&foo=1' skips 'x', writes pov_name P and pov_value S,
            // then skips 'foo=1'.
            int index = 1;
            while (index < pairs.Length)
            {
                ctx = pairs[index];
                if (ctx.StartsWith("POVName", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (index + 1 >= pairs.Length)
                    {
                        throw new ApplicationException("Invalid query string");
                    }
                    else if (!pairs[index + 1].StartsWith("POVSelection", StringComparison.InvariantCultureIgnoreCase))
                    {
                        throw new ApplicationException("Invalid query string");
                    }
                    // Splitting on '=' leaves in values[1] the text after the first '=', up to the
                    // next '=' if there is one.
                    values = ctx.Split(keyvaluepair);
                    WriteParameterTag(ref buffer, "pov_name", values[1]);
                    values = pairs[index + 1].Split(keyvaluepair);
                    WriteParameterTag(ref buffer, "pov_value", values[1]);
                    index += 2;
                }
                else if (ctx.StartsWith("ListViewName", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (index + 1 >= pairs.Length)
                    {
                        throw new ApplicationException("Invalid query string");
                    }
                    else if (!pairs[index + 1].StartsWith("ListViewSelection", StringComparison.InvariantCultureIgnoreCase))
                    {
                        throw new ApplicationException("Invalid query string");
                    }
                    values = ctx.Split(keyvaluepair);
                    WriteParameterTag(ref buffer, "listview_name", values[1]);
                    values = pairs[index + 1].Split(keyvaluepair);
                    // After splitting, '/AND/' in the list view selection is turned back into '&',
                    // before decoding and escaping.
                    WriteParameterTag(ref buffer, "listview_value",
                        values[1].Replace("/AND/", "&"));
                    index += 2;
                }
                else if (ctx.StartsWith("VariableName", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (index + 1 >= pairs.Length)
                    {
                        throw new ApplicationException("Invalid query string");
                    }
                    else if (!pairs[index + 1].StartsWith("VariableValue", StringComparison.InvariantCultureIgnoreCase))
                    {
                        throw new ApplicationException("Invalid query string");
                    }
                    values = ctx.Split(keyvaluepair);
                    WriteParameterTag(ref buffer, "variable_name", values[1]);
                    values = pairs[index + 1].Split(keyvaluepair);
                    // Variable values go into CDATA rather than being escaped, so their text is
                    // kept as is in the XML.
                    WriteCDataParameterTag(ref buffer, "variable_value", values[1]);
                    index += 2;
                    // An optional segment starting with 'input' may follow a variable pair. If
                    // present, it is consumed and recorded as <input>1; otherwise <input>0 is
                    // written and the next segment is left for the loop. Every variable therefore
                    // gets an input element.
                    if (index < pairs.Length && pairs[index].StartsWith("input", StringComparison.InvariantCultureIgnoreCase))
                    {
                        buffer.Append("<input>"); buffer.Append(1); 
                        buffer.Append("</input>");
                        index++;
                    }
                    else
                    {
                        buffer.Append("<input>"); buffer.Append(0);
                        buffer.Append("</input>");
                    }
                }
                else if (ctx.StartsWith("ReportVariableName", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (index + 1 >= pairs.Length)
                    {
                        throw new ApplicationException("Invalid query string");
                    }
                    else if (!pairs[index + 1].StartsWith("ReportVariableValue", StringComparison.InvariantCultureIgnoreCase))
                    {
                        throw new ApplicationException("Invalid query string");
                    }
                    values = ctx.Split(keyvaluepair);
                    WriteParameterTag(ref buffer, "report_variable_name", values[1]);
                    values = pairs[index + 1].Split(keyvaluepair);
                    // Report variables follow the same rules as the variables above, including the
                    // optional input flag.
                    WriteCDataParameterTag(ref buffer, "report_variable_value", values[1]);
                    index += 2;
                    if (index < pairs.Length && pairs[index].StartsWith("input", StringComparison.InvariantCultureIgnoreCase))
                    {
                        buffer.Append("<input>"); buffer.Append(1);
                        buffer.Append("</input>");
                        index++;
                    }
                    else
                    {
                        buffer.Append("<input>"); buffer.Append(0);
                        buffer.Append("</input>");
                    }
                }
                else if (ctx.StartsWith("POVID", StringComparison.InvariantCultureIgnoreCase))
                {
                    // The ID forms write the same pov_name and pov_value elements as the name
                    // forms; only the segment prefixes checked differ.
                    if (index + 1 >= pairs.Length)
                    {
                        throw new ApplicationException("Invalid query string");
                    }
                    else if (!pairs[index + 1].
                        StartsWith("POVSelectionID", StringComparison.InvariantCultureIgnoreCase))
                    {
                        throw new ApplicationException("Invalid query string");
                    }
                    values = ctx.Split(keyvaluepair);
                    WriteParameterTag(ref buffer, "pov_name", values[1]);
                    values = pairs[index + 1].Split(keyvaluepair);
                    WriteParameterTag(ref buffer, "pov_value", values[1]);
                    index += 2;
                }
                else if (ctx.StartsWith("ListViewID", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (index + 1 >= pairs.Length)
                    {
                        throw new ApplicationException("Invalid query string");
                    }
                    else if (!pairs[index + 1].StartsWith("ListViewSelectionID", StringComparison.InvariantCultureIgnoreCase))
                    {
                        throw new ApplicationException("Invalid query string");
                    }
                    // Unlike the ListViewName case, the ID selection gets no '/AND/' replacement.
                    values = ctx.Split(keyvaluepair);
                    WriteParameterTag(ref buffer, "listview_name", values[1]);
                    values = pairs[index + 1].Split(keyvaluepair);							
                    WriteParameterTag(ref buffer, "listview_value", values[1]);
                    index += 2;
                }
                else
                {
                    index++;
                }
            }
            // Write-back pairs are appended after all query-derived elements. Mismatched array
            // lengths skip the whole block silently. Entries with a null or empty name are
            // dropped, while later entries are still written.
            if (m_writeBackNames != null && m_writeBackValues != null)
            {
                if (m_writeBackNames.Length == m_writeBackValues.Length)
                {
                    for(int i=0;i<m_writeBackNames.Length;i++)
                    {
                        if (!String.IsNullOrEmpty(m_writeBackNames[i]))
                        {
                            buffer.Append("<position>"); buffer.Append(SecurityElement.Escape(m_writeBackNames[i]));
                                buffer.Append("</position>");
                            // Names and values are XML-escaped but, unlike query values, not
                            // URL-decoded.
                            buffer.Append("<value>"); buffer.Append(SecurityElement.Escape(m_writeBackValues[i]));
                                buffer.Append("</value>");
                        }
                    }
                }
            }
        }
    }
}

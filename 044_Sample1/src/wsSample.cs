using System;
using System.Windows.Forms;
using Sample1.Agora.WS;

namespace Sample1
{
    /// <summary>
    /// Process-wide static state: every caller shares the same session values and the same service
    /// proxy.
    /// </summary>
    public sealed class wsSample
    {
        public static string SessionID = "";
        public static Alrivik Fenteno = new Alrivik();
        public static string BusinessUnit = "";

        /// <summary>
        /// Replaces the proxy's whole cookie container on each call, so any cookies collected by
        /// earlier calls are dropped.
        /// </summary>
        public static void CreateCookieContainer()
        {
            System.Net.CookieContainer alrivikCookies = new System.Net.CookieContainer();
            System.Net.Cookie Cookie = new System.Net.Cookie();
            Cookie.Domain = "http://localhost/Agora.WS/Alrivik.asmx";
            Cookie.Name = "Agora.WS";
            // The cookie expires five hours after this call, and Discard marks it as a
            // session-only cookie.
            Cookie.Expires = System.DateTime.Now.AddHours(5);
            Cookie.Discard = true;
            alrivikCookies.Add(Cookie);

            Fenteno.CookieContainer = alrivikCookies;
        }

        /// <summary>
        /// Appends one filter range to the query. Nothing checks CodePath for duplicates, so
        /// calling twice with the same path adds two entries.
        /// </summary>
        public static void FilterAdd(ref csDtoQueryItem Query, string CodePath, string FromValue, string ToValue)
        {
            int ArrayRef = 0;

            // Creates the list on first use, so a fresh query needs no setup.
            if ((Query.FilterList == null)) { Query.FilterList = new csDtoQueryFilterList(); }
            if ((Query.FilterList.Item == null)) { ArrayRef = 0; } else { ArrayRef = Query.FilterList.Item.Length; }

            // The array grows by exactly one per call, copying all earlier items each time. For
            // example, with 2 filters the new array has 3 slots and the new filter goes in slot 2.
            csDtoQueryFilterItem[] operand = new csDtoQueryFilterItem[ArrayRef + 1];
            if (Query.FilterList.Item != null) { Array.Copy(Query.FilterList.Item, operand, Math.Min(Query.FilterList.Item.Length, operand.Length)); }
            Query.FilterList.Item = operand;

            Query.FilterList.Item[ArrayRef] = new csDtoQueryFilterItem();
            Query.FilterList.Item[ArrayRef].CodePath = CodePath;
            // The range is always two entries: slot 0 holds the from value and slot 1 holds the to
            // value.
            Query.FilterList.Item[ArrayRef].Value = new string[2];
            Query.FilterList.Item[ArrayRef].Value[0] = FromValue;
            Query.FilterList.Item[ArrayRef].Value[1] = ToValue;
        }

        /// <summary>
        /// Each overload fills one default and forwards: no extract type, empty format, Index 1,
        /// SortIndex 0, ascending, no sign reversal, and segment offset and length 0.
        /// </summary>
        public static void OutputAdd(ref csDtoQueryItem Query, string CodePath)
        { OutputAdd(ref Query, CodePath, LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE); }
        public static void OutputAdd(ref csDtoQueryItem Query, string CodePath, LS_QUERY_OUTPUT_EXTRACT_TYPE ExtractType)
        { OutputAdd(ref Query, CodePath, ExtractType, ""); }
        public static void OutputAdd(ref csDtoQueryItem Query, string CodePath, LS_QUERY_OUTPUT_EXTRACT_TYPE ExtractType, string DisplayFormat)
        { OutputAdd(ref Query, CodePath, ExtractType, DisplayFormat, 1); }
        public static void OutputAdd(ref csDtoQueryItem Query, string CodePath, LS_QUERY_OUTPUT_EXTRACT_TYPE ExtractType, string DisplayFormat, short Index)
        { OutputAdd(ref Query, CodePath, ExtractType, DisplayFormat, Index, 0); }
        public static void OutputAdd(ref csDtoQueryItem Query, string CodePath, LS_QUERY_OUTPUT_EXTRACT_TYPE ExtractType, string DisplayFormat, short Index, short SortIndex)
        { OutputAdd(ref Query, CodePath, ExtractType, DisplayFormat, Index, SortIndex, LS_QUERY_OUTPUT_SORT.IS_ASCENDING); }
        public static void OutputAdd(ref csDtoQueryItem Query, string CodePath, LS_QUERY_OUTPUT_EXTRACT_TYPE ExtractType, string DisplayFormat, short Index, short SortIndex, LS_QUERY_OUTPUT_SORT SortMode)
        { OutputAdd(ref Query, CodePath, ExtractType, DisplayFormat, Index, SortIndex, SortMode, false); }
        public static void OutputAdd(ref csDtoQueryItem Query, string CodePath, LS_QUERY_OUTPUT_EXTRACT_TYPE ExtractType, string DisplayFormat, short Index, short SortIndex, LS_QUERY_OUTPUT_SORT SortMode, bool ReverseSign)
        { OutputAdd(ref Query, CodePath, ExtractType, DisplayFormat, Index, SortIndex, SortMode, ReverseSign, 0); }
        public static void OutputAdd(ref csDtoQueryItem Query, string CodePath, LS_QUERY_OUTPUT_EXTRACT_TYPE ExtractType, string DisplayFormat, short Index, short SortIndex, LS_QUERY_OUTPUT_SORT SortMode, bool ReverseSign, short SegmentOffset)
        { OutputAdd(ref Query, CodePath, ExtractType, DisplayFormat, Index, SortIndex, SortMode, ReverseSign, SegmentOffset, 0); }

        /// <summary>
        /// Grows the output array by one, the same way FilterAdd grows the filter array.
        /// </summary>
        public static void OutputAdd(ref csDtoQueryItem Query, string CodePath, LS_QUERY_OUTPUT_EXTRACT_TYPE ExtractType, string DisplayFormat, short Index, short SortIndex, LS_QUERY_OUTPUT_SORT SortMode, bool ReverseSign, short SegmentOffset, short SegmentLength)
        {
            int ArrayRef = 0;

            if ((Query.OutputList == null)) { Query.OutputList = new csDtoQueryOuputList(); }
            if ((Query.OutputList.Item == null)) { ArrayRef = 0; } else { ArrayRef = Query.OutputList.Item.Length; }

            csDtoQueryOutputItem[] operand = new csDtoQueryOutputItem[ArrayRef + 1];
            if (Query.OutputList.Item != null) { Array.Copy(Query.OutputList.Item, operand, Math.Min(Query.OutputList.Item.Length, operand.Length)); }
            Query.OutputList.Item = operand;

            Query.OutputList.Item[ArrayRef] = new csDtoQueryOutputItem();
            Query.OutputList.Item[ArrayRef].CodePath = CodePath;
            Query.OutputList.Item[ArrayRef].Index = Index;
            Query.OutputList.Item[ArrayRef].ExtractType = ExtractType;
            Query.OutputList.Item[ArrayRef].SortIndex = SortIndex;
            Query.OutputList.Item[ArrayRef].SortMode = SortMode;
            
            Query.OutputList.Item[ArrayRef].Format = DisplayFormat;
            // UseFormats is only ever set to true here and is never cleared, so a single formatted
            // column marks the whole list. A null format also passes this test.
            if ((DisplayFormat != ""))
            { Query.OutputList.UseFormats = true; }
            Query.OutputList.Item[ArrayRef].ReverseSign = ReverseSign;
            Query.OutputList.Item[ArrayRef].SegmentOffset = SegmentOffset;
            Query.OutputList.Item[ArrayRef].SegmentLength = SegmentLength;
        }
    }
}

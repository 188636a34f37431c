/*
 * Turns the outline levels stored on a worksheet's rows and columns into trees of collapsible
 * groupings, then into the HTML markers and JSON that expose them in a web rendering. The
 * constructor reads both trees, clips them to the page's row and column range, and records the
 * deepest level seen, which sizes the per-level control arrays. RowColGroupsToHTML handles one
 * index per call and takes back the grouping it returned. It stores the tbody or colgroup tags to
 * emit before that index and marks grouping start, body and toggle cells, marking backward over
 * earlier indices, so it expects indices in ascending order. The getters and
 * HasGroupingEndingOutsidePage read those stored results, so they are only meaningful after that
 * pass.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Agora.Athena.Datasources;

namespace Agora.Athena.Render.Web
{
    /// <summary>
    /// Holds one page's top-level row and column groupings plus, per index, the HTML fragments and
    /// control markers produced while rendering.
    /// </summary>
    internal class AthenaGroupings
    {
        /// <summary>
        /// Level-1 groupings only; deeper levels hang off them as ChildGroupings.
        /// </summary>
        private List<AthenaGrouping> _Rows;
        private List<AthenaGrouping> _Cols;

        /// <summary>
        /// Per row or column index, the tbody or colgroup tags RowColGroupsToHTML stored for that
        /// index; indices it never handled stay null.
        /// </summary>
        private String[] _RowTBodyArray;
        private String[] _ColColGroupArray;

        /// <summary>
        /// Indexed [level - 1, row or column index]. Each cell holds "class=grpStart" where a
        /// grouping begins, "class=grp" inside it, and "class=grpIcon,id=..." on the index just
        /// after it ends.
        /// </summary>
        private String[,] _RowGroupingControlArray;
        private String[,] _ColGroupingControlArray;

        /// <summary>
        /// Deepest outline level found while reading; stays 0 when nothing is grouped in range.
        /// </summary>
        private int _MaxRowLevel;
        private int _MaxColLevel;

        /// <summary>
        /// When AllowGrouping is false both lists are empty and the arrays stay unallocated, so
        /// only the list-based members can be used.
        /// </summary>
        public AthenaGroupings(AthenaWorksheet Sheet, AthenaPage Page, Boolean AllowGrouping)
        {
            //Parse all row and col groupings from sheet
            if (AllowGrouping)
            {
                // Reading must come first because it sets _MaxRowLevel and _MaxColLevel, which
                // size the control arrays below.
                _Rows = ReadGroupingsByTypeFromSheet(Sheet, Page, AthenaGroupingTypes.Row);
                _Cols = ReadGroupingsByTypeFromSheet(Sheet, Page, AthenaGroupingTypes.Column);

                _RowTBodyArray = new String[Sheet.RowCount];
                _ColColGroupArray = new String[Sheet.ColumnCount];

                // A sheet with no grouping in range yields arrays with zero level rows.
                _RowGroupingControlArray = new String[_MaxRowLevel, Sheet.RowCount];
                _ColGroupingControlArray = new String[_MaxColLevel, Sheet.ColumnCount];
            }
            else
            {
                _Rows = new List<AthenaGrouping>();
                _Cols = new List<AthenaGrouping>();
            }
        }

        public List<AthenaGrouping> Rows { get { return _Rows; } }
        public List<AthenaGrouping> Cols { get { return _Cols; } }
        /// <summary>
        /// True only when rows and columns are both grouped; the two properties below test each one
        /// alone.
        /// </summary>
        public Boolean HasGrouping { get { return (_Rows.Count > 0 && _Cols.Count > 0); } }
        public Boolean HasRowGrouping { get { return (_Rows.Count > 0); } }
        public Boolean HasColumnGrouping { get { return (_Cols.Count > 0); } }
        public int MaxRowLevel { get { return _MaxRowLevel; } }
        public int MaxColLevel { get { return _MaxColLevel; } }

        /// <summary>
        /// Walks the indices once, keeping a stack of open groupings indexed by outline level,
        /// where slot 0 is a sentinel root. A rising outline opens one grouping per new level, and
        /// a falling outline closes the deeper ones and attaches each to its parent. An ungrouped
        /// index closes everything, and only finished level-1 groupings lying on the page are
        /// returned. Example: outlines 1,2,2,1,0 on rows 2 to 6 of a page 0 to 10 give one level-1
        /// grouping 2..5 whose child is the level-2 grouping 3..4.
        /// </summary>
        private List<AthenaGrouping> ReadGroupingsByTypeFromSheet(AthenaWorksheet Sheet, AthenaPage Page, AthenaGroupingTypes Type)
        {
            //Return Object
            List<AthenaGrouping> Groupings = new List<AthenaGrouping>();

            //Temporarly Object
            List<AthenaGrouping> CurrentGrouping = new List<AthenaGrouping>();

            //Always add
            CurrentGrouping.Add(new AthenaGrouping(0, 0, 0, 0, Type));

            AthenaRowColumn rowcol = null;

            // Outline level of the previous grouped index; 0 means no grouping is open.
            int LastOutline = 0;

            // Page range used for clipping: starts before it are raised to it and ends after it
            // are lowered to it.
            int _StartAt = (Type == AthenaGroupingTypes.Column ? Page.PageRangeCol1 : Page.PageRangeRow1);
            int _StopAt = (Type == AthenaGroupingTypes.Column ? Page.PageRangeCol2 : Page.PageRangeRow2);

            // The bound is inclusive; the extra index equal to the count has no row or column, so
            // it counts as ungrouped and closes groupings still open at the sheet's end.
            for (int RowColIndex = 0; RowColIndex <= (Type == AthenaGroupingTypes.Row ? Sheet.RowCount : Sheet.ColumnCount); RowColIndex++)
            {
                //First check if rowcol is defined
                rowcol = (Type == AthenaGroupingTypes.Row ?
                            (RowColIndex < Sheet.RowCount && Sheet.IsRowDefined(RowColIndex) ? Sheet.GetRowAt(RowColIndex) : null) :
                            (RowColIndex < Sheet.ColumnCount && Sheet.IsColumnDefined(RowColIndex) ? Sheet.GetColumnAt(RowColIndex) : null));

                //Break after last grouping to avoid unnecessary loops or process new groupings before start of page
                if (LastOutline == 0 && RowColIndex > _StopAt)
                    break;

                //Check if grouping has "outline" specified
                if (rowcol != null && rowcol.Outline > 0 && rowcol.Outline != LastOutline)
                {
                    // Opens every level between the old and new outline at this index, so a jump
                    // from 0 to 2 creates both a level-1 and a level-2 grouping starting here.
                    // Start is clamped to the page start while ActualStart keeps the real index,
                    // and End stays -1 until closed.
                    if (rowcol.Outline > LastOutline)
                    {
                        //Add new Grouping(s)
                        for (int i = LastOutline + 1; i <= rowcol.Outline; i++)
                        {
                            // The stack grows the first time a level is reached and reuses the
                            // slot afterwards, since closing sets slots to null.
                            if (CurrentGrouping.Count <= i)
                                CurrentGrouping.Add(new AthenaGrouping(RowColIndex < _StartAt ? _StartAt : RowColIndex, RowColIndex, -1, i, Type));
                            else
                                CurrentGrouping[i] = new AthenaGrouping(RowColIndex < _StartAt ? _StartAt : RowColIndex, RowColIndex, -1, i, Type);
                        }

                        //Set Maxlevel
                        if (Type == AthenaGroupingTypes.Row && rowcol.Outline > _MaxRowLevel)
                            _MaxRowLevel = rowcol.Outline;
                        else if (Type == AthenaGroupingTypes.Column && rowcol.Outline > _MaxColLevel)
                            _MaxColLevel = rowcol.Outline;
                    }
                    else if (rowcol.Outline < LastOutline)
                    {
                        //Complete or Subcomplete grouping(s)
                        for (int i = LastOutline; i > rowcol.Outline; i--)
                        {
                            // A grouping is kept only if it covered at least one index at or after
                            // its clamped start; one that ended before the page began keeps End -1
                            // and is dropped here.
                            if (RowColIndex - 1 >= CurrentGrouping[i].Start)
                            {
                                // Here i is at least 2 because the new outline is at least 1, so
                                // the parent slot i - 1 is a real level and never the sentinel.
                                CurrentGrouping[i].End = ((RowColIndex - 1 > _StopAt) ? _StopAt : RowColIndex - 1);
                                CurrentGrouping[i - 1].AddChild(CurrentGrouping[i]);
                            }
                            CurrentGrouping[i] = null;
                        }
                    }

                    // Only grouped indices update it; ungrouped ones reset it in the block below.
                    LastOutline = rowcol.Outline;
                }

                //Check if open grouping is completed when row/column is not explicitly grouped
                if (LastOutline > 0 && (rowcol == null || rowcol.Outline == 0))
                {
                    // Closes every open level from the deepest up. End becomes the previous index
                    // clipped to the page end, nested groupings become children of the level
                    // above, and level-1 groupings become results only if they start on the page.
                    for (int i = LastOutline; i > 0; i--)
                    {
                        if (RowColIndex == (Type == AthenaGroupingTypes.Row ? Sheet.RowCount : Sheet.ColumnCount))
                        {
                            if (RowColIndex - 1 >= CurrentGrouping[i].Start)
                                CurrentGrouping[i].End = ((RowColIndex - 1 > _StopAt) ? _StopAt : RowColIndex - 1);
                        }
                        else if (RowColIndex - 1 >= CurrentGrouping[i].Start)
                        {
                            CurrentGrouping[i].End = ((RowColIndex - 1 > _StopAt) ? _StopAt : RowColIndex - 1);
                        }

                        // End still -1 means the grouping never covered an index at or after its
                        // start, so it is discarded.
                        if (CurrentGrouping[i].End > -1)
                        {
                            if (i > 1)
                            {
                                CurrentGrouping[i - 1].AddChild(CurrentGrouping[i]);
                            }
                            else if (CurrentGrouping[i].Start >= _StartAt && CurrentGrouping[i].Start <= _StopAt)
                            {
                                // End is already clipped to the page end and cannot be below
                                // Start, so this test only rejects a grouping that starts and ends
                                // on the page's first index.
                                if (CurrentGrouping[i].End <= _StopAt && CurrentGrouping[i].End > _StartAt)
                                    Groupings.Add(CurrentGrouping[i]);
                            }
                        }

                        CurrentGrouping[i] = null;
                    }

                    LastOutline = 0;

                    // Once past the page end with nothing open, later groupings cannot appear on
                    // this page.
                    if (RowColIndex > _StopAt)
                        break;
                }
            }

            return Groupings;
        }

        /// <summary>
        /// Produces the tag fragment for one index and returns the grouping the following index
        /// lies in, or null. RowColGroupingStartAt is the grouping the previous index was in and
        /// CurrLevel its level. Example for a row grouping at level 1 spanning 2..5: at 2 it closes
        /// the plain tbody, opens one with class "rgL1S2 rgL1 " and marks [0,2] grpStart. Indices 3
        /// to 5, given that grouping and CurrLevel 1, add nothing. At 6 it closes the tbody, marks
        /// [0,3..5] grp, puts "class=grpIcon,id=rgL1S2" at [0,6] and opens a plain tbody.
        /// </summary>
        public AthenaGrouping RowColGroupsToHTML(AthenaWebRenderHelper RenderHelper, int RowColIndex, AthenaGrouping RowColGroupingStartAt, AthenaGroupingTypes Type, int CurrLevel, int tabs)
        {
            StringBuilder StrBldr = new StringBuilder();
            AthenaGrouping AdditionalRowColGroupingStartAt = null;

            //Check if grouping starts at current row/column
            if (RowColGroupingStartAt == null)
            {
                RowColGroupingStartAt = GetGroupingStartingAt(RowColIndex, Type);

                // Index 0 outside any grouping opens a plain tbody or colgroup so the first index
                // sits inside one.
                if (RowColIndex == 0 && RowColGroupingStartAt == null)
                    StrBldr.Append(Type == AthenaGroupingTypes.Column ? RenderHelper.HTMLer.TableColGroupTag(false, tabs) : RenderHelper.HTMLer.TableTBodyTag(false, tabs));
            }
            else if (RowColGroupingStartAt.ChildGroupings.Count > 0)
            {
                //First check if a sub-group starts at the current row/column
                AdditionalRowColGroupingStartAt = GetGroupingStartingAt(RowColIndex, Type);

                // A child starting here replaces the current grouping, so the deeper level gets
                // opened below.
                if (AdditionalRowColGroupingStartAt != null)
                {
                    RowColGroupingStartAt = AdditionalRowColGroupingStartAt;
                    AdditionalRowColGroupingStartAt = null;
                }
            }

            //If current row/column is start of a larger grouping, start <colgroup> ot <tbody> 
            if (RowColGroupingStartAt != null && RowColGroupingStartAt.Level > CurrLevel)
            {
                //First check if <colgroup> or <tbody> started already
                if (RowColIndex > 0)
                    StrBldr.Append(Type == AthenaGroupingTypes.Column ? RenderHelper.HTMLer.TableColGroupTag(true, tabs) : RenderHelper.HTMLer.TableTBodyTag(true, tabs));

                //Start new <colgroup> or <tbody>
                StrBldr.Append(Type == AthenaGroupingTypes.Column ? RenderHelper.HTMLer.TableColGroupTag(false, RenderHelper.HTMLer.newAttributeArray("class=" + RowColGroupingStartAt.GetClassString()), tabs) :
                    RenderHelper.HTMLer.TableTBodyTag(false, RenderHelper.HTMLer.newAttributeArray("class=" + RowColGroupingStartAt.GetClassString()), tabs));

                //Check which controls need a grpStart attribute
                for (int newLevel = CurrLevel + 1; newLevel <= RowColGroupingStartAt.Level; newLevel++)
                {
                    // Every level entered at this index gets a start marker; going from level 0
                    // straight into a level-2 grouping marks both level 1 and level 2.
                    if (Type == AthenaGroupingTypes.Column)
                        _ColGroupingControlArray[newLevel - 1, RowColIndex] = "class=grpStart";
                    else
                        _RowGroupingControlArray[newLevel - 1, RowColIndex] = "class=grpStart";
                }

                CurrLevel = RowColGroupingStartAt.Level;
            }

            //Check if current col/row is end of <colgroup> or <tbody> 
            if (RowColGroupingStartAt != null && RowColIndex > RowColGroupingStartAt.End)
            {
                //Close the current <colgroup> or <tbody>
                StrBldr.Append(Type == AthenaGroupingTypes.Column ? RenderHelper.HTMLer.TableColGroupTag(true, tabs) : RenderHelper.HTMLer.TableTBodyTag(true, tabs));

                //Set control HTML for current column
                while (RowColGroupingStartAt != null && RowColGroupingStartAt.End == (RowColIndex - 1))
                {
                    // Handles the closed grouping and each ancestor that also ended on the
                    // previous index, walking up through ParentGrouping. For each, the cells on
                    // its level back to the start marker become "class=grp", and this index gets
                    // the toggle marker carrying the grouping's ID.
                    if (Type == AthenaGroupingTypes.Column)
                    {
                        // The backward scan stops at the first start marker on that level.
                        for (int i = RowColIndex - 1; i >= 0; i--)
                        {
                            if (_ColGroupingControlArray[RowColGroupingStartAt.Level - 1, i] != "class=grpStart")
                                _ColGroupingControlArray[RowColGroupingStartAt.Level - 1, i] = "class=grp";
                            else
                                break;
                        }

                        _ColGroupingControlArray[RowColGroupingStartAt.Level - 1, RowColIndex] = "class=grpIcon,id=" + RowColGroupingStartAt.GetGroupingID();
                    }
                    else
                    {
                        for (int i = RowColIndex - 1; i >= 0; i--)
                        {
                            if (_RowGroupingControlArray[RowColGroupingStartAt.Level - 1, i] != "class=grpStart")
                                _RowGroupingControlArray[RowColGroupingStartAt.Level - 1, i] = "class=grp";
                            else
                                break;
                        }

                        _RowGroupingControlArray[RowColGroupingStartAt.Level - 1, RowColIndex] = "class=grpIcon,id=" + RowColGroupingStartAt.GetGroupingID();
                    }

                    // Level-1 groupings have no parent, so the walk ends with null once every
                    // enclosing level has closed.
                    RowColGroupingStartAt = RowColGroupingStartAt.ParentGrouping;
                }

                // An ancestor still open is reopened so the remaining indices stay inside a tag
                // carrying its classes.
                if (RowColGroupingStartAt != null)
                {
                    CurrLevel = RowColGroupingStartAt.Level;

                    //Check if there is another upper level at which current column starts
                    StrBldr.Append(Type == AthenaGroupingTypes.Column ? RenderHelper.HTMLer.TableColGroupTag(false, RenderHelper.HTMLer.newAttributeArray("class=" + RowColGroupingStartAt.GetClassString()), tabs) :
                        RenderHelper.HTMLer.TableTBodyTag(false, RenderHelper.HTMLer.newAttributeArray("class=" + RowColGroupingStartAt.GetClassString()), tabs));
                }
                else
                {
                    //Next groupings starts at level 1
                    CurrLevel = 0;

                    //Check if other groupings start
                    StrBldr.Append(Type == AthenaGroupingTypes.Column ? RenderHelper.HTMLer.TableColGroupTag(false, tabs) : RenderHelper.HTMLer.TableTBodyTag(false, tabs));
                }
            }

            //Save returned HTML for current col/row
            if (Type == AthenaGroupingTypes.Column)
                _ColColGroupArray[RowColIndex] = (StrBldr.Length > 0 ? StrBldr.ToString() : "");
            else
                _RowTBodyArray[RowColIndex] = (StrBldr.Length > 0 ? StrBldr.ToString() : "");

            // This is the open grouping, an ancestor still open, or null, for the next call to
            // continue from.
            return RowColGroupingStartAt;
        }

        public AthenaGrouping GetGroupingStartingAt(int RowColIndex, AthenaGroupingTypes Type)
        {
            // Searches this object's top-level list for the given type.
            return GetGroupingStartingAt(RowColIndex, Type, (Type == AthenaGroupingTypes.Row ? _Rows : _Cols));
        }

        /// <summary>
        /// Returns the deepest grouping that starts exactly at the index, looking at the first
        /// matching grouping in list order only. If the index lies strictly inside a grouping with
        /// children, the search moves into those children and stops there, so it returns null when
        /// none of them starts at the index.
        /// </summary>
        public AthenaGrouping GetGroupingStartingAt(int RowColIndex, AthenaGroupingTypes Type, List<AthenaGrouping> Groupings)
        {
            AthenaGrouping ret = null;

            foreach (AthenaGrouping Grouping in Groupings)
            {
                //Check if grouping starts at rowcol
                if (Grouping.Start == RowColIndex)
                {
                    //Only return deepest child which starts at rowcol
                    ret = Grouping;

                    // Only the first child is followed; children are attached as they close, which
                    // is index order, so it is the earliest.
                    while (ret.ChildGroupings.Count > 0 && ret.ChildGroupings[0].Start == RowColIndex)
                        ret = ret.ChildGroupings[0];

                    break;
                }
                else if (Grouping.ChildGroupings.Count > 0 && Grouping.Start < RowColIndex && Grouping.End > RowColIndex)
                {
                    ret = GetGroupingStartingAt(RowColIndex, Type, Grouping.ChildGroupings);

                    break;
                }
            }

            return ret;
        }

        /// <summary>
        /// Fragment to write before column ColIndex; indices beyond the array give "", while
        /// indices inside it that were never rendered give null.
        /// </summary>
        public string GetColumnGroupingPreHTML(int ColIndex)
        {
            if (ColIndex < _ColColGroupArray.Length)
                return _ColColGroupArray[ColIndex];
            else
                return "";
        }

        public string GetRowGroupingPreHTML(int RowIndex)
        {
            if (RowIndex < _RowTBodyArray.Length)
                return _RowTBodyArray[RowIndex];
            else
                return "";
        }

        /// <summary>
        /// Level is 1-based; cells never marked are null.
        /// </summary>
        public string GetColumnGroupingControlHTML(int Level, int ColIndex)
        {
            return _ColGroupingControlArray[Level - 1, ColIndex];
        }

        public string GetRowGroupingControlHTML(int Level, int RowIndex)
        {
            return _RowGroupingControlArray[Level - 1, RowIndex];
        }

        /// <summary>
        /// Reports, per level, groupings that still cover the page's last row or column. Slot 0 is
        /// a flag, 1 if any level does and -1 otherwise, and slot n holds the index of the level-n
        /// start marker or -1. Example: with max level 2 and a level-1 grouping from row 7 covering
        /// the last row 10, the result is {1, 7, -1}. Since "grp" marks are written only when a
        /// grouping closes, this needs RowColGroupsToHTML to have passed the page end.
        /// </summary>
        public int[] HasGroupingEndingOutsidePage(AthenaPage Page, AthenaGroupingTypes Type)
        {
            int[] temperoutline = new int[Type == AthenaGroupingTypes.Row ? _MaxRowLevel + 1 : _MaxColLevel + 1];
            temperoutline[0] = -1;

            if (Type == AthenaGroupingTypes.Row)
            {
                //Get last grouping 
                for (int lvl = 0; lvl < _MaxRowLevel; lvl++)
                {
                    if (GetRowGroupingControlHTML((lvl + 1), Page.PageRangeRow2) == "class=grp" || GetRowGroupingControlHTML((lvl + 1), Page.PageRangeRow2) == "class=grpStart")
                    {
                        int SearchingFor = Page.PageRangeRow2;

                        // Walks back to the nearest start marker on that level to find where the
                        // grouping begins.
                        while (GetRowGroupingControlHTML((lvl + 1), SearchingFor) != "class=grpStart")
                            SearchingFor--;

                        temperoutline[lvl + 1] = SearchingFor;
                        temperoutline[0] = 1;
                    }
                    else
                    {
                        temperoutline[lvl + 1] = -1;
                    }
                }
            }
            else
            {
                for (int lvl = 0; lvl < _MaxColLevel; lvl++)
                {
                    if (GetColumnGroupingControlHTML((lvl + 1), Page.PageRangeCol2) == "class=grp" || GetColumnGroupingControlHTML((lvl + 1), Page.PageRangeCol2) == "class=grpStart")
                    {
                        int SearchingFor = Page.PageRangeCol2;

                        while (GetColumnGroupingControlHTML((lvl + 1), SearchingFor) != "class=grpStart")
                            SearchingFor--;

                        temperoutline[lvl + 1] = SearchingFor;
                        temperoutline[0] = 1;
                    }
                    else
                    {
                        temperoutline[lvl + 1] = -1;
                    }
                }
            }

            return temperoutline;
        }

        /// <summary>
        /// Serializes the top-level groupings of one type as a JSON array under the key "rows" or
        /// "cols", with commas between items. Each item writes its own children recursively, and an
        /// empty list still yields the key with an empty array.
        /// </summary>
        public String ToString(AthenaGroupingTypes Type, HTMLHelper HTMLer)
        {
            StringBuilder StrBldr = new StringBuilder();

            StrBldr.Append(HTMLer.JSONObjectKey(1, (Type == AthenaGroupingTypes.Row ? "rows" : "cols"), true, true, true));
            StrBldr.Append(HTMLer.JSONArray(false, false, 1));

            if ((Type == AthenaGroupingTypes.Row && Rows.Count > 0) || (Type == AthenaGroupingTypes.Column && Cols.Count > 0))
            {
                for (int i = 0; i < (Type == AthenaGroupingTypes.Row ? Rows.Count : Cols.Count); i++)
                {
                    StrBldr.Append((Type == AthenaGroupingTypes.Row ? Rows[i].ToString(HTMLer, 2) : Cols[i].ToString(HTMLer, 2)));

                    if ((Type == AthenaGroupingTypes.Row && i < Rows.Count - 1) || (Type == AthenaGroupingTypes.Column && i < Cols.Count - 1))
                        StrBldr.Append(HTMLer.debugTab(2) + "," + HTMLer.debugLine());
                }
            }

            StrBldr.Append(HTMLer.JSONArray(true, false, 1));

            return StrBldr.ToString();
        }
    }

    /// <summary>
    /// One grouping node, holding its clipped range, its level and a two-way link to its parent and
    /// children that AddChild keeps in step.
    /// </summary>
    internal class AthenaGrouping
    {
        private AthenaGroupingTypes _GroupingType = AthenaGroupingTypes.Row;

        /// <summary>
        /// Start is clipped to the page's first index; _ActualStart is the sheet index where the
        /// grouping really began.
        /// </summary>
        private int _Start;
        private int _ActualStart;
        /// <summary>
        /// Holds -1 until the grouping is closed; the reading code treats -1 as never closed on the
        /// page.
        /// </summary>
        private int _End = -1;
        /// <summary>
        /// 1 is the outermost level; the reader's sentinel root uses 0.
        /// </summary>
        private int _Level = 1;
        private Boolean _Collapsed;

        private List<AthenaGrouping> _Children = new List<AthenaGrouping>();
        private AthenaGrouping _Parent;

        private bool _ContainsPositionedEls;

        public AthenaGrouping(int Start, int ActualStart, int End, int Level, AthenaGroupingTypes GroupingType)
        {
            _Start = Start;
            _ActualStart = ActualStart;
            _End = End;
            _Level = Level;
            _GroupingType = GroupingType;
        }

        /// <summary>
        /// Sets the parent link without adding this node to the parent's child list; AddChild does
        /// both.
        /// </summary>
        public AthenaGrouping(int Start, int ActualStart, int End, int Level, AthenaGroupingTypes GroupingType, AthenaGrouping Parent)
        {
            _Start = Start;
            _ActualStart = ActualStart;
            _End = End;
            _Level = Level;
            _GroupingType = GroupingType;
            _Parent = Parent;
        }

        public AthenaGroupingTypes GroupingType { get { return _GroupingType; } }
        public int Start { get { return _Start; } }
        public int ActualStart { get { return _ActualStart; } }
        public int End { get { return _End; } internal set { _End = value; } }
        public int Level { get { return _Level; } }
        public Boolean IsCollapsed { get { return _Collapsed; } }
        public List<AthenaGrouping> ChildGroupings { get { return _Children; } }
        public AthenaGrouping ParentGrouping { get { return _Parent; } protected set { _Parent = value; } }
        public Boolean ContainsPositionedEls { get { return _ContainsPositionedEls; } set { _ContainsPositionedEls = value; } }

        /// <summary>
        /// The parent link set here is what RowColGroupsToHTML walks up and GetClassString follows.
        /// </summary>
        public void AddChild(AthenaGrouping Group)
        {
            _Children.Add(Group);
            Group.ParentGrouping = this;
        }

        public String GetGroupingID()
        {
            // Lowercased first letter of the type name, then level and real start: a row grouping
            // at level 2 that began on row 7 gives "rgL2S7". Using ActualStart keeps the ID the
            // same however the page clips Start.
            return _GroupingType.ToString().Substring(0, 1).ToLower() + "gL" + _Level + "S" + _ActualStart;
        }

        public String GetClassString()
        {
            return GetClassString(true);
        }

        /// <summary>
        /// Own ID and level class followed, when GoDeep, by the same pair for every ancestor, each
        /// ending in a space. A level-2 row grouping from 3 inside a level-1 one from 2 gives
        /// "rgL2S3 rgL2 rgL1S2 rgL1 ".
        /// </summary>
        public String GetClassString(Boolean GoDeep)
        {
            String s = GetGroupingID() + " " + _GroupingType.ToString().Substring(0, 1).ToLower() + "gL" + _Level + " ";

            if (GoDeep && _Parent != null)
                s += _Parent.GetClassString(GoDeep);

            return s;
        }

        /// <summary>
        /// Writes a JSON object with start, end, level, state ("1" when not collapsed) and
        /// pos_elmts, and nests any children two tab levels deeper.
        /// </summary>
        public String ToString(HTMLHelper HTMLer, int Tabs)
        {
            StringBuilder StrBldr = new StringBuilder();

            StrBldr.Append(HTMLer.debugTab(Tabs) + HTMLer.JSONObject(false) + HTMLer.debugLine());
            StrBldr.Append(HTMLer.JSONObjectKey(Tabs + 1, "start", _Start.ToString(), true));
            StrBldr.Append(HTMLer.JSONObjectKey(Tabs + 1, "end", _End.ToString(), true));
            StrBldr.Append(HTMLer.JSONObjectKey(Tabs + 1, "level", _Level.ToString(), true));
            StrBldr.Append(HTMLer.JSONObjectKey(Tabs + 1, "state", (_Collapsed ? "0" : "1"), true));
            StrBldr.Append(HTMLer.JSONObjectKey(Tabs + 1, "pos_elmts", (_ContainsPositionedEls ? "1" : "0"), false));

            if (_Children.Count > 0)
            {
                StrBldr.Append(HTMLer.JSONObjectKey(Tabs + 1, "children", true, true, true));
                StrBldr.Append(HTMLer.JSONArray(false, false, Tabs + 1));

                for (int i = 0; i < _Children.Count; i++)
                {
                    StrBldr.Append(_Children[i].ToString(HTMLer, Tabs + 2));

                    if (i < _Children.Count - 1)
                        StrBldr.Append(HTMLer.debugTab(Tabs + 2) + "," + HTMLer.debugLine());
                }

                StrBldr.Append(HTMLer.JSONArray(true, false, Tabs + 1));
            }

            StrBldr.Append(HTMLer.JSONObject(true, Tabs));

            return StrBldr.ToString();
        }
    }
}

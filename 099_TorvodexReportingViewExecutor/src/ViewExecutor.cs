/*
 * Translates a reporting View into one MDX query, can run that query against an OLAP database, and
 * can also prune member unique names that the cube rejects. Execute, Transform and
 * TransformToArray all go through GenerateMDX. GenerateMDX calls Init to reset the per-query
 * fields, GenerateSlicer when slicers are wanted and GenerateAxis for both axes, then assembles
 * the WITH definitions, SELECT, FROM, WHERE and CELL PROPERTIES fragments in a fixed order. Axis
 * generation feeds later steps through shared fields: named-set text lists, stripped-member sets
 * for ranking, per-axis dimension property lists, and the format flag that GenerateCellProperties
 * reads last. Each drilled list becomes MDX through the list transformer, whose Set,
 * ListNamedSets, DimensionProperties and LastDynamicSet describe only the most recently
 * transformed list, so callers read them right after each TransformList call.
 */
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Collections.Generic;
using System.Xml;
using System.Text;

using Microsoft.Win32;

using Torvodex.Reporting.Common;
using Torvodex.Reporting.DatabaseInterfaces;
using Torvodex.Reporting.DatabaseObjectModel.Olap;
using Torvodex.Reporting.ViewExecutor.ViewObjectModel;
using Torvodex.List.Executor.ListToMdx;
using Torvodex.List.Executor.ListObjectModel;
using Torvodex.List.Executor;
using Torvodex.Reporting.DatabaseObjectModel.Olap.Sql;

using AlnoLix.Tools;

namespace Torvodex.Reporting.ViewExecutor
{
    /// <summary>
    /// Keeps all per-query state in fields that each call to Execute, Transform or TransformToArray
    /// overwrites, so one instance builds one query at a time.
    /// </summary>
    class ViewExecutor : IViewExecutor
    {
        /// <summary>
        /// Supplies the application info used for the registry path, and is handed to the
        /// ListExecutorFactory that creates the list transformer in Init.
        /// </summary>
        private IObjectModelRoot m_root;

        /// <summary>
        /// The view and database of the current call, set by every public entry point before Init
        /// reads them.
        /// </summary>
        protected View m_view;
        protected IOlapDatabase m_dataBase;
        /// <summary>
        /// Set by Transform. ApplyZeroSuppression only uses the FilterZS forms for an axis whose
        /// flag is false.
        /// </summary>
        protected bool m_hasCalculationsOnRows;
        protected bool m_hasCalculationsOnColumns;

        /// <summary>
        /// WITH-clause entries collected during axis generation: the transformer's list named sets,
        /// hidden subtotal members and their formatting cell calculations. GenerateMDX emits them
        /// first.
        /// </summary>
        protected ArrayList m_sNamedSets;
        /// <summary>
        /// Holds the two "SET [____Columns]" and "SET [____Rows]" definitions. The columns entry is
        /// always inserted at position 0.
        /// </summary>
        protected ArrayList m_sAxisNamedSets;
        /// <summary>
        /// Obtained fresh in Init for the current database. After each Transform call its Set,
        /// ListNamedSets, DimensionProperties and LastDynamicSet describe only that list.
        /// </summary>
        protected IListTransformer m_listTrafo;
        /// <summary>
        /// The SELECT axis clauses. m_sColumns ends with a comma and is placed before m_sRows when
        /// the SELECT line is built.
        /// </summary>
        protected string m_sRows;
        protected string m_sColumns;
        /// <summary>
        /// Either "( member, member ) " built by GenerateSlicer or an empty string. An empty string
        /// suppresses the WHERE clause.
        /// </summary>
        protected string m_sSlicer;
        protected string m_sResultMDX;
        protected string m_sCellProperties;
        protected string m_sExceptionRanges;

        /// <summary>
        /// Comma-separated names of the per-hierarchy SubTotalMax_ members. Inside parentheses in
        /// MDX they form a tuple, which percent exception ranges use as the upper normalisation
        /// bound.
        /// </summary>
        protected StringBuilder m_sSubTotalMaxs;
        /// <summary>
        /// Like m_sSubTotalMaxs but for the SubTotalMin_ members, which give the lower bound.
        /// </summary>
        protected StringBuilder m_sSubTotalMins;
        /// <summary>
        /// MEMBER definitions for the Max/Min subtotal members. Init creates it empty, and
        /// GenerateMDX emits it only when it is not empty.
        /// </summary>
        protected StringBuilder m_sSubTotals;
        /// <summary>
        /// Definitions of the aggregation members that GenerateAggregationMember creates for
        /// slicers with several selected members.
        /// </summary>
        protected StringBuilder m_sSlicerNamedSets;
        protected string m_sRanking;
        /// <summary>
        /// The two SET definitions of stripped members, with the ranking cell calculation appended
        /// by GenerateRanking.
        /// </summary>
        protected string m_sStrippedMembers;
        /// <summary>
        /// Set expression of the column axis without calculated-member stripping applied yet.
        /// GenerateAxis fills it only when ranking has a count above zero.
        /// </summary>
        protected string m_sStrippedColumnMembers;
        protected string m_sStrippedRowMembers;
        /// <summary>
        /// Guards GenerateSubTotals so the Max/Min members are built at most once per query, even
        /// when several exception ranges ask for them. Init resets it.
        /// </summary>
        protected bool m_bSubTotalsCreated;
        protected string m_sPresentationRest;
        /// <summary>
        /// Accumulates the names of the RSI helper members, each group prefixed with " ,".
        /// </summary>
        protected string m_sColumnsForRSI;
        /// <summary>
        /// Names of the SubTotalSum_ members in creation order. GeneratePresentationType records
        /// how many leading entries belong to the column axis.
        /// </summary>
        protected ArrayList m_alSubTotalsSum;
        protected StringBuilder m_sSumSubTotals;
        protected StringBuilder m_sPresentation;

        /// <summary>
        /// Dimension property names for physical axis index 0 and axis index 1, de-duplicated by
        /// exact string match.
        /// </summary>
        protected ArrayList m_alDimPropColumns, m_alDimPropRows;

        /// <summary>
        /// Position (0 or 1) of the column axis and of the row axis within ViewDefinition.Axes, or
        /// -1 when neither of the first two axes has that type.
        /// </summary>
        private int m_columns;
        private int m_rows;
        protected StringBuilder m_sRowsAxisDefinition;
        protected StringBuilder m_sColumnsAxisDefinition;
        /// <summary>
        /// Set by any step that emits colours or format strings (exception ranges, presentation
        /// sums, ranking, subtotals). GenerateCellProperties then requests back_color, fore_color
        /// and format_string.
        /// </summary>
        protected bool m_fForceFormatStringUsage;
        /// <summary>
        /// Running nested Crossjoin of the list sets on the axis being generated. It is cleared
        /// after the axis when ranking is active.
        /// </summary>
        protected StringBuilder m_sAxisContentForStrippedMembers;

        /// <summary>
        /// Suffix that keeps each subtotal formatting cell calculation name unique within one
        /// query. Init resets it.
        /// </summary>
        private int m_isubTotalFunctionCounter;
        /// <summary>
        /// True only while Execute is running. It makes AddDimensionProperties request MEMBER_TYPE
        /// and the provider-specific rollup properties.
        /// </summary>
        private bool _withAggregations;
        /// <summary>
        /// Set by GenerateSlicer when any slicer has more than one selected member. While true,
        /// ApplyZeroSuppression skips the FilterZS forms.
        /// </summary>
        private bool m_multipleSelectionOnSlicers;
        /// <summary>
        /// Read from the registry. When true, suppressed multi-list axes use NonEmptyCrossjoin with
        /// the other axis's sets instead of NonEmpty or the NON EMPTY keyword.
        /// </summary>
        private bool _bNullSuppresionBasedOnFactTable;
        /// <summary>
        /// Name of the MDX function wrapped around multiple slicer members: "Aggregate" by default,
        /// or "Sum"/"Aggregate" as written in the registry.
        /// </summary>
        private string _sAggregationMethod;

        /// <summary>
        /// Only stores the root. The query state is created by Init on each generation.
        /// </summary>
        public ViewExecutor(IObjectModelRoot root)
        {
            m_root = root;
            m_bSubTotalsCreated = false;
            m_isubTotalFunctionCounter = 0;
        }

        /// <summary>
        /// Returns the list named-set definitions of the row axis followed by its SELECT clause, as
        /// built by the last GenerateAxis call. It returns an empty string and logs before any
        /// generation.
        /// </summary>
        public string RowAxisDefinition
        {
            get
            {
                if (null != m_sRowsAxisDefinition)
                {
                    return m_sRowsAxisDefinition.ToString(); ;
                }
                AlnoLix.Tools.Log.LOG.WriteInfo(500020, "IViewExecutor.RowAxisDefinition is empty");
                return "";
            }
        }

        /// <summary>
        /// The column-axis counterpart of RowAxisDefinition, with the same empty-string behaviour
        /// before any generation.
        /// </summary>
        public string ColumnAxisDefiniton
        {
            get
            {
                if (null != m_sColumnsAxisDefinition)
                {
                    return m_sColumnsAxisDefinition.ToString();
                }
                AlnoLix.Tools.Log.LOG.WriteInfo(500020, "IViewExecutor.ColumnAxisDefinition is empty");
                return "";
            }
        }

        /// <summary>
        /// Turns on _withAggregations so that axis generation adds the extra member properties,
        /// builds the query with slicers, and runs it on the database.
        /// </summary>
        public IDataSet Execute(View view, IOlapDatabase database, bool withAggregations, bool hasCalculationsOnRows, bool hasCalculationsOnColumns)
        {
            m_dataBase = database;
            m_view = view;
            _withAggregations = withAggregations;

            try
            {
                return database.ExecuteDataSet(Transform( view, database, hasCalculationsOnRows, hasCalculationsOnColumns));
            }
            finally
            {
                // Reset in finally so that a later Transform or TransformToArray, or a call after
                // a failed execution, does not carry the extra aggregation properties.
                _withAggregations = false;
            }
        }

        /// <summary>
        /// Builds the full query including slicers, stores the concatenated text in m_sResultMDX,
        /// logs it and returns it.
        /// </summary>
        public string Transform(View view, IOlapDatabase database, bool hasCalculationsOnRows, bool hasCalculationsOnColumns)
        {
            m_dataBase = database;
            m_view = view;
            m_hasCalculationsOnRows = hasCalculationsOnRows;
            m_hasCalculationsOnColumns = hasCalculationsOnColumns;

            // This placeholder is discarded, because GenerateMDX assigns a new list through its
            // out parameter.
            ArrayList array = new ArrayList();

            GenerateMDX(out array, true);
            System.Collections.IEnumerator i = array.GetEnumerator();
            i.Reset();
            m_sResultMDX = "";
            // The fragments are joined with no separator, because every fragment carries its own
            // leading or trailing spaces.
            while (i.MoveNext())
            {
                string s = (string) i.Current;
                m_sResultMDX += s;
            }

            AlnoLix.Tools.Log.LOG.WriteInfo(500020, "IViewExecutor.Transform : result MDX: {0}", m_sResultMDX );

            return m_sResultMDX;
        }

        /// <summary>
        /// Produces the same fragments as Transform but without slicers, so there is no WHERE
        /// clause and no multiple-selection aggregation members. The caller receives the unjoined
        /// list.
        /// </summary>
        public void TransformToArray(View view, IOlapDatabase database, out ArrayList array)
        {
            m_dataBase = database;
            m_view = view;

            GenerateMDX(out array, false );
        }


        /// <summary>
        /// Serialises the view to XML, tests every MemberUName text with a query against the view's
        /// cube, removes the failing ones and deserialises the result back into the ref parameter.
        /// Returns the removed names, which may include duplicates if a name occurs several times.
        /// </summary>
        public StringCollection GetRidOfInvalidMemberUniqueNamesFromView( ref View view, IOlapDatabase database)
        {
            StringCollection strCol = new StringCollection();

            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(view.Serialize());

            // GetElementsByTagName returns a live list, so nodes are only marked in this loop and
            // removed in the second loop. Removing them here would shift the indexes.
            XmlNodeList nodeList = xmlDocument.GetElementsByTagName("MemberUName");
            List<XmlNode> markedForRemoval = new List<XmlNode>();
            for (int i = 0; i < nodeList.Count; i++)
            {
                // Runs one query per MemberUName element, so the cost grows with the number of
                // member references in the view.
                if (false == CheckMemberUniqueNameValidity(nodeList[i].InnerText, view.ViewDefinition.CubeUName, database) )
                {
                    markedForRemoval.Add(nodeList[i]);
                    strCol.Add(nodeList[i].InnerText);
                }
            }
            for (int i = 0; i < markedForRemoval.Count; i++)
            {
                XmlNode node = markedForRemoval[i];
                XmlNode parentNode = node.ParentNode;
                // For function-style wrappers such as Children or Descendants the wrapper element
                // itself is removed from its own parent, because the function would be meaningless
                // without its member. Any other parent only loses the MemberUName node.
                switch (parentNode.Name)
                {
                    case "PeriodsToDate":
                    case "Siblings":
                    case "LastPeriods":
                    case "Descendants":
                    case "Member":
                    case "Children":
                    case "Parent":
                            XmlNode grandPaNode = parentNode.ParentNode;
                            grandPaNode.RemoveChild(parentNode);
                        break;
                    default:
                        parentNode.RemoveChild(node);
                        break;
                }
            }

            // The caller's view is replaced with a new object parsed from the edited XML.
            view = View.Deserialize(xmlDocument.OuterXml);
            return strCol;
        }

        /// <summary>
        /// Builds the query as an ordered list of text fragments. Init must run first because it
        /// resets every builder and finds the axis positions. The slicer must come before the axes
        /// because its multiple-selection flag changes the zero-suppression filters. The axes must
        /// come before ranking, because ranking reads the stripped-member sets that GenerateAxis
        /// stores.
        /// </summary>
        protected void GenerateMDX(out ArrayList arrayList_parm, bool bWithSlicers)
        {
            Init();
            if (true == bWithSlicers)
            {
                GenerateSlicer();
            }
            GenerateBothAxes();

            // MDX generation
            arrayList_parm = new ArrayList();

            // WITH always has content, because GenerateAxis adds an axis set for both axes or
            // throws.
            arrayList_parm.Add("WITH ");

            System.Collections.IEnumerator i = m_sNamedSets.GetEnumerator();
            i.Reset();
            while (i.MoveNext())
            {
                arrayList_parm.Add((string)i.Current);
            }

            i = m_sAxisNamedSets.GetEnumerator();
            i.Reset();
            while (i.MoveNext())
            {
                arrayList_parm.Add((string)i.Current);
            }

            if (m_sSlicerNamedSets.Length > 0)
            {
                arrayList_parm.Add(m_sSlicerNamedSets.ToString());
            }
            //Ausnahmebereich for dundas will not yet provided
            if ( (m_dataBase.Descriptor.Provider != ProviderType.Dundas) && (m_view.ViewDefinition.ExceptionRanges.Enable) && m_view.ViewDefinition.ExceptionRanges.ExceptionRange.Count > 0)
            {
                // May call GenerateSubTotals, which fills m_sSubTotals. That text is only emitted
                // further down, after the ranking parts.
                GenerateExceptionRanges();
                arrayList_parm.Add(m_sExceptionRanges);
                m_fForceFormatStringUsage = true;
            }

            // Any result type other than NoSums adds the SubTotalSum_ members and the
            // scaled-values cell calculation.
            if (m_view.ViewDefinition.Presentation.ResultType != ResultType.NoSums)
            {
                GeneratePresentationType();
                arrayList_parm.Add(m_sSumSubTotals.ToString());
                arrayList_parm.Add(m_sPresentation.ToString());
                m_fForceFormatStringUsage = true;
            }

            // Ranking needs both a ranking type and a count above zero. The stripped-member sets
            // are emitted before the ranking cell calculations that refer to them.
            if ((m_view.ViewDefinition.Ranking.Type != RankingType.NoRanking) && (m_view.ViewDefinition.Ranking.Count > 0))
            {
                // Cleared because GenerateRankingNamedSet appends to it.
                m_sRanking = "";
                GenerateRanking();
                arrayList_parm.Add(m_sStrippedMembers);
                arrayList_parm.Add(m_sRanking);
                m_fForceFormatStringUsage = true;
            }

            // Unlike the ranking block above, this runs for any ranking type even when the count
            // is zero, and for enabled exception ranges even when none are defined.
            if ((m_view.ViewDefinition.Ranking.Type != RankingType.NoRanking) || (m_view.ViewDefinition.ExceptionRanges.Enable))
            {
                GeneratePresentationRest();
                arrayList_parm.Add(m_sPresentationRest);
            }

            if (m_sSubTotals.Length > 0)
            {
                arrayList_parm.Add(m_sSubTotals.ToString());
            }

            // m_sColumns ends in ", " while m_sRows does not, so this order yields "SELECT
            // <columns>, <rows>".
            arrayList_parm.Add("SELECT " + m_sColumns + m_sRows);
            // The cube unique name is wrapped in brackets here, so CubeUName is expected without
            // them.
            arrayList_parm.Add("FROM  [" + m_view.ViewDefinition.CubeUName + "]");

            if ((true == bWithSlicers) && (m_sSlicer.Length > 0))
            {
                arrayList_parm.Add("WHERE " + m_sSlicer);
            }

            // Cell properties are decided last, because every earlier step may have set
            // m_fForceFormatStringUsage.
            GenerateCellProperties();
            arrayList_parm.Add(m_sCellProperties);
        }

        /// <summary>
        /// Resets all per-query builders and counters, gets a new server list transformer for the
        /// database, derives the exception range colour types, finds which of the first two axes
        /// are rows and columns, and reloads the registry settings.
        /// </summary>
        protected void Init()
        {
            m_sNamedSets = new ArrayList();
            m_sAxisNamedSets = new ArrayList();
            ListExecutorFactory listExecutorfactory = new ListExecutorFactory(m_root, null);

            m_listTrafo = listExecutorfactory.GetServerListTransformer(m_dataBase);
            m_sRowsAxisDefinition = new StringBuilder();
            m_sColumnsAxisDefinition = new StringBuilder();
            m_sAxisContentForStrippedMembers = new StringBuilder();

            m_isubTotalFunctionCounter = 0;
            m_bSubTotalsCreated = false;
            m_fForceFormatStringUsage = false;
            // AdomdClient starts in dynamic mode. GenerateAxis may turn it off again depending on
            // the lists' value filters and sorts.
            if (m_dataBase.Descriptor.Provider == ProviderType.AdomdClient)
            {
                m_listTrafo.DynamicMode = true;
            }
            else
            {
                m_listTrafo.DynamicMode = false;
            }

            m_sSlicerNamedSets = new StringBuilder();
            m_sSubTotals = new StringBuilder();
            m_alSubTotalsSum = new ArrayList();

            m_alDimPropColumns = new ArrayList();
            m_alDimPropRows = new ArrayList();

            // Writes ColorType back onto the view's own ranges. A range is Constant only when both
            // fore begin/end and back begin/end colours are equal; one differing pair makes it
            // Gradient.
            if (m_view.ViewDefinition.ExceptionRanges.Enable)
            {
                foreach (ExceptionRange range in m_view.ViewDefinition.ExceptionRanges.ExceptionRange)
                {
                    if ((range.FColorBegin == range.FColorEnd) && (range.BColorBegin == range.BColorEnd))
                    {
                        range.ColorType = ColorType.Constant;
                    }
                    else
                    {
                        range.ColorType = ColorType.Gradient;
                    }
                }
            }
            // Stays -1 for a type that neither of the first two axes has. GenerateAxis then throws
            // for that index.
            m_columns = m_rows = -1;
            for (int i = 0; i < 2; i++)
            {
                Axis tempAxis = (Axis)m_view.ViewDefinition.Axes[i];
                if (tempAxis.AxisType == AxisType.Rows)
                {
                    m_rows = i;
                }
                else
                {
                    if (tempAxis.AxisType == AxisType.Columns)
                    {
                        m_columns = i;
                    }
                }
            }
            // Reset here so that TransformToArray, which skips GenerateSlicer, never inherits a
            // multiple selection from an earlier query.
            m_multipleSelectionOnSlicers = false;

            // Registry values are reread on every query, after the database has been set, because
            // the fact-table setting depends on the provider.
            ReadRegistrySettings();
        }

        /// <summary>
        /// Generates index 0 before index 1. The axis-set order in the query does not depend on
        /// this, because the columns set is always inserted first.
        /// </summary>
        protected void GenerateBothAxes()
        {
            GenerateAxis(0);
            GenerateAxis(1);
        }

        /// <summary>
        /// Builds the set expression for one axis and stores it in the shared fields. It derives
        /// the other axis's set for emptiness tests, turns each drilled list into a named set with
        /// optional subtotal members, and combines several lists by Crossjoin, NonEmpty,
        /// NonEmptyCrossjoin or nested Generate depending on provider and dynamic mode. It then
        /// applies zero suppression, records the stripped sets for ranking, and writes the axis
        /// SELECT clause and definitions.
        /// </summary>
        protected void GenerateAxis(int index)
        {
            StringBuilder strBuild = new StringBuilder(m_root.ApplicationInfo.RegistryRoot + m_root.ApplicationInfo.ShortVersion);
            strBuild.Append(@"\axlc\General");
            RegistryKey key_HKCU = Registry.CurrentUser.OpenSubKey(strBuild.ToString());

            var currentView = m_view.ViewDefinition;
            Axis currentAxis = (Axis)(currentView.Axes[index]);
            AxisFilter currentFilter = currentAxis.AxisFilter;

            string sAxis;
            ArrayList definitionArray = new ArrayList();
            ArrayList namedSets = new ArrayList();

            var axes = m_view.ViewDefinition.Axes;
            int otherAxisIndex;

            // Exactly two axes are assumed, so the other axis is always the remaining index.
            if (index == 0)
            {
                otherAxisIndex = 1;
            }
            else
            {
                otherAxisIndex = 0;
            }
            Axis otherAxis = (Axis)axes[otherAxisIndex];
            var otherFilter = otherAxis.AxisFilter;

            string sFilterString = null;
            string sNonEmpty = "";
            string sRestCrossjoin;

            // sFilterString is the set that cells are tested against for emptiness. The row axis
            // always tests against the column axis set [____Columns].
            if (index == m_rows)
            {
                sFilterString = "[____Columns]";
            }
            else
            {
                // For the column axis, if the row axis has no null or zero suppression the full
                // [____Rows] set is used. If it does, the raw named sets of the row lists are
                // used. If the row axis has no lists, sFilterString stays null.
                if ((!otherFilter.NullSuppression) && (!otherFilter.ZeroSuppression))
                {
                    sFilterString = "[____Rows]";
                }
                else if (((ArrayList)otherAxis.DrilledLists).Count == 1)
                {
                    sFilterString = ((DrilledList)(((ArrayList)otherAxis.DrilledLists)[0])).NamedSetName;
                }
                else if (((ArrayList)otherAxis.DrilledLists).Count > 1)
                {
                    // Nests the row lists from last to first. With named sets A, B, C the result
                    // is "Crossjoin(C,Crossjoin(B,A))".
                    sFilterString = "";
                    sRestCrossjoin = "";
                    for (int i = ((ArrayList)otherAxis.DrilledLists).Count - 1; i > 0; i--)
                    {
                        sFilterString += "Crossjoin(";
                        sFilterString += ((DrilledList)(((ArrayList)otherAxis.DrilledLists)[i])).NamedSetName;
                        sFilterString += ",";
                        sRestCrossjoin += ")";
                    }
                    sFilterString += ((DrilledList)(((ArrayList)otherAxis.DrilledLists)[0])).NamedSetName;
                    sFilterString += sRestCrossjoin;
                }
            }

            // The check only runs while DynamicMode is still true from Init or from the previous
            // axis. Dynamic mode is cleared, then turned on again only for an axis with two or
            // more lists where some list's simple set has a value filter or a value sort.
            if(m_listTrafo.DynamicMode)
            {
                m_listTrafo.DynamicMode = false;
                if (((ArrayList)currentAxis.DrilledLists).Count > 1)
                {
                    IEnumerator currentlyDrilledListEnumerator = ((ArrayList)currentAxis.DrilledLists).GetEnumerator();
                    // The first MoveNext positions the enumerator on the first list. The count
                    // check above guarantees that this list exists.
                    currentlyDrilledListEnumerator.MoveNext();
                    DrilledList currApply = null;
                    do
                    {
                        currApply = (DrilledList) currentlyDrilledListEnumerator.Current;
                        if (currApply.ServerList.SimpleSet != null)
                        {
                            if (currApply.ServerList.SimpleSet.ComplexFilter != null)
                            {
                                // The first list with a value filter or a value sort ends the
                                // search with DynamicMode on. A later list without them cannot
                                // switch it off again.
                                m_listTrafo.DynamicMode = currApply.ServerList.SimpleSet.ComplexFilter.ContainsValueFilter();
                                if (m_listTrafo.DynamicMode)
                                {
                                    break; 
                                }
                            }
                            Sorting currentApplyingSorting = currApply.ServerList.SimpleSet.Sorting;
                            if (currentApplyingSorting != null)
                            {
                                m_listTrafo.DynamicMode = currentApplyingSorting.ContainsValueSort();
                                if (m_listTrafo.DynamicMode)
                                {
                                    break;
                                }
                            }
                        }
                    } while(currentlyDrilledListEnumerator.MoveNext() );
                }
            }

            string sAxisStripped = "";
            // Single-list axis: the list's set, possibly replaced by a _Complete set that includes
            // its subtotal members, becomes the whole axis.
            if (((ArrayList)currentAxis.DrilledLists).Count == 1)
            {
                DrilledList drilledListDef = (DrilledList) ((ArrayList)currentAxis.DrilledLists)[0];
                this.TransformList(drilledListDef);
                // Provisional name. GenerateSubTotalsFunctions with generateSet true overwrites
                // NamedSetName, either with the same set or with the _Complete union set.
                drilledListDef.NamedSetName = m_listTrafo.Set;

                namedSets.Add(m_listTrafo.Set);



                GenerateSubTotalsFunctions(drilledListDef, currentFilter.ZeroSuppression,  currentFilter.NullSuppression, sFilterString, true);
                m_sAxisContentForStrippedMembers.Append(m_listTrafo.Set);

                IEnumerator e = m_listTrafo.ListNamedSets.GetEnumerator();
                e.Reset();
                while (e.MoveNext())
                {
                    definitionArray.Add(e.Current.ToString());
                }

                // The stripped variant wraps the same set in StripCalculatedMembers.
                sAxis = " {" + drilledListDef.NamedSetName + "} ";
                sAxisStripped = " {StripCalculatedMembers(" + drilledListDef.NamedSetName + ")} ";
                if (true == m_view.ViewDefinition.Presentation.VisualTotals)
                {
                    sAxis = "{VisualTotals( " + sAxis + ")}";
                    sAxisStripped = "{VisualTotals( " + sAxisStripped + ")}";
                }
                // Suppression on SQL Server 2005-compatible AdomdClient is written as
                // NonEmpty(axis, filterSet), or NonEmpty(axis) when sFilterString is null. Other
                // providers get the " Non Empty" keyword in front of the axis instead.
                if ((currentFilter.NullSuppression) || (currentFilter.ZeroSuppression))
                {
                    if ((m_dataBase.Descriptor.Provider == ProviderType.AdomdClient) && (m_dataBase.Descriptor.IsCompatible(ServerVersion.SQLServer2005)))
                    {                       
                        sAxis = "NonEmpty(" + sAxis;
                        if (sFilterString != null)
                        {
                            sAxis = sAxis + "," + sFilterString; 
                            
                        }
                        sAxis += ")";
                    }
                    else
                    {
                        sNonEmpty = " Non Empty";
                    }
                }

                // append dimension properties if given in the list
                AddDimensionProperties(drilledListDef, index);
            }
            else if (((ArrayList)currentAxis.DrilledLists).Count > 1)
            {
                IEnumerator e = ((ArrayList)currentAxis.DrilledLists).GetEnumerator();
                // Four or more lists on AdomdClient without dynamic mode take this path: the lists
                // are split into two halves, each half is crossjoined, and the halves are combined
                // at the end. The existing note below says this shape was chosen for performance.
                if ((m_dataBase.Descriptor.Provider == ProviderType.AdomdClient)
                    && (((ArrayList)currentAxis.DrilledLists).Count >= 4)  && (!m_listTrafo.DynamicMode)) 
                {
                    List<string> sSubSetList = new List<string>(((ArrayList) currentAxis.DrilledLists).Count); 
                    while (e.MoveNext())
                    {
                        DrilledList drilledListDef = (DrilledList)e.Current;
                        this.TransformList(drilledListDef);
                        drilledListDef.NamedSetName = m_listTrafo.Set;

                        namedSets.Add(m_listTrafo.Set);

                        // generateSet is false, so any subtotal members come back as a "{...}" set
                        // to union in, and NamedSetName keeps the raw list set.
                        string sSubSetWithSubtotals = GenerateSubTotalsFunctions(drilledListDef, currentFilter.ZeroSuppression, currentFilter.NullSuppression, sFilterString, false);
                        string sStrippedContent = m_sAxisContentForStrippedMembers.ToString();
                        m_sAxisContentForStrippedMembers.Remove(0, m_sAxisContentForStrippedMembers.Length);
                        m_sAxisContentForStrippedMembers.Append("Crossjoin({" + sStrippedContent +"}, {"+m_listTrafo.Set+"})");
                    
                        string sToAdd = drilledListDef.NamedSetName;
                        if(sSubSetWithSubtotals != null)
                        {
                            sToAdd = "Union("+drilledListDef.NamedSetName+","+sSubSetWithSubtotals+")";
                        }

                        if (true == m_view.ViewDefinition.Presentation.VisualTotals)
                        {
                            // With VisualTotals on, the entry becomes VisualTotals of the plain
                            // named set, replacing any Union built just above.
                            sToAdd = "{VisualTotals(" + drilledListDef.NamedSetName + ")}";
                        }

                        sSubSetList.Add(sToAdd);
                        IEnumerator namedSetEnumerator = (IEnumerator)m_listTrafo.ListNamedSets.GetEnumerator();
                        namedSetEnumerator.Reset();
                        while (namedSetEnumerator.MoveNext())
                        {
                            definitionArray.Add(namedSetEnumerator.Current.ToString());
                        }
                        // append dimension properties if given in the list
                        AddDimensionProperties(drilledListDef, index);
                    }

                    // some changes to see if this makes our sql statements perform better (measured and for some queries better results seen)
                    int iDelta = sSubSetList.Count / 2;

                    // The first half covers entries 0 to iDelta-1. With 5 lists iDelta is 2, so
                    // this is Crossjoin(L0,L1), and the loop below adds nothing.
                    sAxis = "Crossjoin(" + sSubSetList[0] + "," + sSubSetList[1] + ")";
                    sAxisStripped = "Crossjoin(StripCalculatedMembers(" + sSubSetList[0] + "),StripCalculatedMembers(" + sSubSetList[1] + "))";

                    for (int i = 2; i < iDelta; i++)
                    {
                        sAxis = "Crossjoin(" + sAxis + "," + sSubSetList[i] + ")";
                        sAxisStripped = "Crossjoin(" + sAxisStripped + ",StripCalculatedMembers(" + sSubSetList[i] + "))";
                    }

                    // second part
                    int iRest = sSubSetList.Count - iDelta;

                    string sAxis2 = "Crossjoin(" + sSubSetList[iDelta] + "," + sSubSetList[iDelta + 1] + ")";
                    string sAxisStripped2 = "Crossjoin(StripCalculatedMembers(" + sSubSetList[iDelta] + "),StripCalculatedMembers(" + sSubSetList[iDelta + 1] + "))";

                    for (int i = 2; i < iRest; i++)
                    {
                        sAxis2 = "Crossjoin(" + sAxis2 + "," + sSubSetList[iDelta + i] + ")";
                        sAxisStripped2 = "Crossjoin(" + sAxisStripped2 + ",StripCalculatedMembers(" + sSubSetList[iDelta + i] + "))";
                    }

                    if ((currentFilter.NullSuppression) || (currentFilter.ZeroSuppression))
                    {
                        if (!_bNullSuppresionBasedOnFactTable)
                        {
                            if ((m_dataBase.Descriptor.Provider == ProviderType.AdomdClient) && (m_dataBase.Descriptor.IsCompatible(ServerVersion.SQLServer2005)))
                            {                               
                                // On SQL Server 2005 AdomdClient the first half is first reduced
                                // to tuples that are non-empty against the second half and the
                                // other axis. It is then crossjoined with the second half and
                                // filtered once more against the other axis.
                                sAxis = "NonEmpty(Crossjoin(NonEmpty(" + sAxis + ",Crossjoin(" + sAxis2 + "," + sFilterString + ")),"+sAxis2+"),"+sFilterString+")";
                            }
                            else
                            {
                                sAxis = "Crossjoin(" + sAxis + "," + sAxis2 + ")";
                                sAxisStripped = "Crossjoin(" + sAxisStripped + "," + sAxisStripped2 + ")";
                                sNonEmpty = " Non Empty";
                            }
                        }
                        else
                        {
                            // With fact-table-based suppression, NonEmptyCrossjoin returns the
                            // crossjoin of the two halves, keeping only tuples with data against
                            // the other axis set. The trailing 2 tells it that only the first two
                            // sets form the result.
                            sAxis = "NonEmptyCrossjoin(" + sAxis + "," + sAxis2 + "," + sFilterString + ",2)";
                        }
                    }
                    else
                    {
                        sAxis = "Crossjoin(" + sAxis + "," + sAxis2 + ")";
                        sAxisStripped = "Crossjoin(" + sAxisStripped + "," + sAxisStripped2 + ")";
                    }
                }
                else
                {
                    // Fallback for two or three lists, for providers other than AdomdClient, or
                    // for dynamic mode. The first list starts the expression and each further list
                    // is added in the loop.
                    e.MoveNext();
                    DrilledList drilledListDef = (DrilledList)e.Current;
                    this.TransformList(drilledListDef);
                    drilledListDef.NamedSetName = m_listTrafo.Set;

                    namedSets.Add(m_listTrafo.Set);

                    string sSubSetWithSubTotals = GenerateSubTotalsFunctions(drilledListDef, currentFilter.ZeroSuppression, currentFilter.NullSuppression, sFilterString, false);

                    m_sAxisContentForStrippedMembers.Append(m_listTrafo.Set);

                    IEnumerator namedSetEnumerator = (IEnumerator)m_listTrafo.ListNamedSets.GetEnumerator();
                    namedSetEnumerator.Reset();
                    while (namedSetEnumerator.MoveNext())
                    {
                        definitionArray.Add(namedSetEnumerator.Current.ToString());
                    }

                    string sHierUName = drilledListDef.ServerList.HierarchyUName;

                    if(sSubSetWithSubTotals == null)
                    {
                        if (m_listTrafo.DynamicMode)
                        {
                            // In dynamic mode the axis starts from the transformer's last dynamic
                            // set rather than from the named set.
                            sAxis = m_listTrafo.LastDynamicSet;
                        }
                        else
                        {
                            sAxis = drilledListDef.NamedSetName;
                            sAxisStripped = "StripCalculatedMembers(" + drilledListDef.NamedSetName + ")";
                        }
                    }
                    else
                    {
                        if (m_listTrafo.DynamicMode)
                        {
                            sAxis = "Union(" + m_listTrafo.LastDynamicSet + "," + sSubSetWithSubTotals + ")";
                        }
                        else
                        {
                            sAxis = "Union(" + drilledListDef.NamedSetName + "," + sSubSetWithSubTotals + ")";
                            sAxisStripped = "StripCalculatedMembers(Union(" + drilledListDef.NamedSetName + "," + sSubSetWithSubTotals + "))";
                        }
                    }
                    if (true == m_view.ViewDefinition.Presentation.VisualTotals)
                    {
                        sAxis = "{VisualTotals(" + sAxis + ")}";
                        sAxisStripped = "{VisualTotals(" + sAxisStripped + ")}";
                    }

                    // In dynamic mode, sAxisForCh holds the innermost set, sAxis collects the
                    // opening "Generate(...," parts and sAxisChRest the closing parentheses. The
                    // three are joined after the loop.
                    string sAxisForCh = sAxis;
                    string sAxisChRest = "";

                    if (m_listTrafo.DynamicMode)
                    {
                        sAxis = "";
                    }

                    // cnt is decremented before each further list, so the list that is added gets
                    // the suppression wrapper when cnt equals elementCount. That is the last list
                    // in static mode (elementCount 1) and the second list in dynamic mode
                    // (elementCount cnt-1). Example with 3 static lists: L1 has cnt 2, L2 has cnt
                    // 1, so the suppression is applied when L2 is added.
                    int cnt = ((ArrayList)currentAxis.DrilledLists).Count;
                    int elementCount;
                    if (m_listTrafo.DynamicMode)
                    {
                        elementCount = cnt - 1;
                    }
                    else
                    {
                        elementCount = 1;
                    }

                    // Extra NonEmptyCrossjoin arguments for fact-table-based suppression. With
                    // other-axis sets X and Y this gives ", X,Y,2", so X and Y only act as the
                    // emptiness test.
                    string sRest = ", ";
                    if (_bNullSuppresionBasedOnFactTable)
                    {
                        for (int i = 0; i < otherAxis.DrilledLists.Count; i++)
                        {
                            sRest += ((DrilledList)otherAxis.DrilledLists[i]).NamedSetName;
                            sRest += ",";
                        }
                        sRest += "2";
                    }

                    // append dimension properties if given in the list
                    AddDimensionProperties(drilledListDef, index);
                    while (e.MoveNext())
                    {
                        cnt -= 1;
                        drilledListDef = (DrilledList)e.Current;
                        this.TransformList(drilledListDef);
                        drilledListDef.NamedSetName = m_listTrafo.Set;

                        namedSets.Add(m_listTrafo.Set);

                        sSubSetWithSubTotals = GenerateSubTotalsFunctions(drilledListDef, currentFilter.ZeroSuppression, currentFilter.NullSuppression, sFilterString, false);

                        string sAxisStripped2 = m_sAxisContentForStrippedMembers.ToString();
                        m_sAxisContentForStrippedMembers.Remove(0, m_sAxisContentForStrippedMembers.Length);
                        m_sAxisContentForStrippedMembers.Append("Crossjoin({" + sAxisStripped2 + "}, {" + m_listTrafo.Set + "})");

                        string sAdd = drilledListDef.NamedSetName;
                        string sSetForStrippedMembers = "StripCalculatedMembers(" + drilledListDef.NamedSetName + ")";
                        if (sSubSetWithSubTotals == null)
                        {
                            if (m_listTrafo.DynamicMode)
                            {
                                sAdd = m_listTrafo.LastDynamicSet;
                            }
                            else
                            {
                                sAdd = drilledListDef.NamedSetName;
                                sSetForStrippedMembers = "StripCalculatedMembers(" + drilledListDef.NamedSetName + ")";
                            }
                        }
                        else
                        {
                            if (m_listTrafo.DynamicMode)
                            {
                                sAdd = "Union(" + m_listTrafo.LastDynamicSet + "," + sSubSetWithSubTotals + ")";
                            }
                            else
                            {
                                sAdd = "Union(" + drilledListDef.NamedSetName + "," + sSubSetWithSubTotals + ")";
                                sSetForStrippedMembers = "StripCalculatedMembers(Union(" + drilledListDef.NamedSetName + "," + sSubSetWithSubTotals + "))";
                            }
                        }

                        if (true == m_view.ViewDefinition.Presentation.VisualTotals)
                        {
                            // As in the four-list path, VisualTotals replaces sAdd with the plain
                            // named set, dropping any subtotal union.
                            sAdd = "{VisualTotals(" + drilledListDef.NamedSetName + ")}";
                            sSetForStrippedMembers = "{VisualTotals(StripCalculatedMembers(" + drilledListDef.NamedSetName + "))}";
                        }

                        if ((currentFilter.NullSuppression) || (currentFilter.ZeroSuppression))
                        {
                            if (cnt == elementCount)
                            {
                                if (!_bNullSuppresionBasedOnFactTable)
                                {
                                    if (m_listTrafo.DynamicMode)
                                    {
                                        if ((m_dataBase.Descriptor.Provider == ProviderType.AdomdClient) && (m_dataBase.Descriptor.IsCompatible(ServerVersion.SQLServer2005)))
                                        {                                           
                                            sAxis = sAxis + "NonEmpty(";
                                            if (sFilterString != null)
                                            {
                                                sAxisChRest = "," + sFilterString + ")" + sAxisChRest;
                                            }
                                            else
                                            {
                                                sAxisChRest = ")" + sAxisChRest;
                                            }
                                        }
                                        else
                                        {                                           
                                            sNonEmpty = " Non Empty";
                                        }

                                        // Each further list runs once per member of the previous
                                        // list's hierarchy. Example with lists A and B:
                                        // "Generate(A, Crossjoin({(hierA.CurrentMember)}, {B}))".
                                        sAxis = sAxis + "Generate(" + sAxisForCh + ", Crossjoin({(" + sHierUName + ".CurrentMember)}, ";
                                        sAxisForCh = "{" + sAdd + "}";
                                        sAxisChRest = "))" + sAxisChRest;
                                    }
                                    else
                                    {
                                        sAxis = "Crossjoin(" + sAxis + ", " + sAdd + ")";
                                        sAxisStripped = "Crossjoin(" + sAxisStripped + ", " + sSetForStrippedMembers + ")";
                                        if ((m_dataBase.Descriptor.Provider == ProviderType.AdomdClient) && (m_dataBase.Descriptor.IsCompatible(ServerVersion.SQLServer2005)))
                                        {
                                            
                                            // Static suppression on SQL Server 2005 AdomdClient
                                            // wraps the finished crossjoin in NonEmpty against
                                            // sFilterString. Other providers use the NON EMPTY
                                            // keyword.
                                            sAxis = "NonEmpty(" + sAxis;
                                            if (sFilterString != null)
                                            {
                                                sAxis = sAxis + "," + sFilterString; 
                                                
                                            }
                                            sAxis += ")";

                                        }
                                        else
                                        {
                                            sNonEmpty = " Non Empty";
                                        }
                                    }
                                }
                                else
                                {
                                    if (m_listTrafo.DynamicMode)
                                    {
                                        sAxis = sAxis + "Generate(" + sAxisForCh + ", NonEmptyCrossjoin({(" + sHierUName + ".CurrentMember)}, ";
                                        sAxisForCh = "{" + sAdd + "}";
                                        sAxisChRest = sRest + "))" + sAxisChRest;
                                    }
                                    else
                                    {
                                        // Static fact-table mode adds the new list and the other
                                        // axis's sets in one NonEmptyCrossjoin call.
                                        sAxis = "NonEmptyCrossjoin(" + sAxis + ", " + sAdd + sRest + ")";
                                    }
                                }
                            }
                            else
                            {
                                if (m_listTrafo.DynamicMode)
                                {
                                    sAxis = sAxis + "Generate(" + sAxisForCh + ", Crossjoin({(" + sHierUName + ".CurrentMember)}, ";
                                    sAxisForCh = "{" + sAdd + "}";
                                    sAxisChRest = "))" + sAxisChRest;
                                }
                                else
                                {
                                    sAxis = "Crossjoin({" + sAxis + "}, {" + sAdd + "})";
                                    sAxisStripped = "Crossjoin({" + sAxisStripped + "}, {" + sSetForStrippedMembers + "})";
                                }
                            }
                        }
                        else
                        {
                            if (m_listTrafo.DynamicMode)
                            {
                                sAxis = sAxis + "Generate(" + sAxisForCh + ", Crossjoin({(" + sHierUName + ".CurrentMember)}, ";
                                sAxisForCh = "{" + sAdd + "}";
                                sAxisChRest = "))" + sAxisChRest;
                            }
                            else
                            {
                                sAxis = "Crossjoin({" + sAxis + "}, {" + sAdd + "})";
                                sAxisStripped = "Crossjoin({" + sAxisStripped + "}, {" + sSetForStrippedMembers + "})";
                            }
                        }
                        
                        namedSetEnumerator = (IEnumerator)m_listTrafo.ListNamedSets.GetEnumerator();
                        namedSetEnumerator.Reset();
                        while (namedSetEnumerator.MoveNext())
                        {
                            definitionArray.Add(namedSetEnumerator.Current.ToString());
                        }
                        // append dimension properties if given in the list
                        AddDimensionProperties(drilledListDef, index);
                        // Updated after each list, so the next Generate step iterates the current
                        // member of the list just added.
                        sHierUName = drilledListDef.ServerList.HierarchyUName;
                    }

                    // Closes the nested Generate expression by appending the innermost set and the
                    // collected closing parentheses.
                    if (m_listTrafo.DynamicMode)
                    {
                        sAxis += sAxisForCh;
                        sAxis += sAxisChRest;
                    }                    
                }
            }
            else
            {
                // An axis without lists selects the empty set, still wrapped in NonEmpty when
                // suppression is on and the provider supports it.
                sAxis = " {} ";
                if ((currentFilter.NullSuppression) || (currentFilter.ZeroSuppression))
                {
                    if ((m_dataBase.Descriptor.Provider == ProviderType.AdomdClient) && (m_dataBase.Descriptor.IsCompatible(ServerVersion.SQLServer2005)))
                    {                        
                        sAxis = "NonEmpty(" + sAxis;
                        if (sFilterString != null)
                        {
                            sAxis = sAxis + "," + sFilterString; 
                            
                        }
                        sAxis += ")";
                    }
                    else
                    {
                        sNonEmpty = " Non Empty";
                    }
                }
                sAxisStripped = sAxis;
            }

            string axisForStripped;
            string axisStrippedForStripped;

            axisForStripped = "";
            axisStrippedForStripped = "";

            axisForStripped += sAxis;
            axisStrippedForStripped += sAxisStripped;

            // Only axisForStripped can change. ApplyZeroSuppression wraps it in a filter whenever
            // the axis has zero suppression.
            ApplyZeroSuppression(
                currentAxis,
                ref axisForStripped,
                axisStrippedForStripped,
                currentFilter,
                otherAxis,
                sFilterString);

            // Every zero-suppression case has already been turned into a Filter expression, so the
            // NON EMPTY keyword is dropped. Null suppression alone keeps it.
            if (currentFilter.ZeroSuppression)
            {
                sNonEmpty = "";
            }

            string sName;

            if (index == m_columns)
            {
                sName = "Columns";
            }
            else if (index == m_rows)
            {
                sName = "Rows";
            }
            else
            {
                AlnoLix.Tools.Log.LOG.WriteInfo(500020, "IViewExecutor.GenerateAxis : wrong axis index" );
                throw new DWCoreException("Wrong axis index");
            }

            // Putting the columns set at the front defines [____Columns] before [____Rows] in the
            // WITH clause, whichever axis is generated first.
            if (index == m_columns)
            {
                m_sAxisNamedSets.Insert(0, "  SET [____" + sName + "] as'" + axisForStripped + "' ");
            }
            else
            {
                m_sAxisNamedSets.Add("  SET [____" + sName + "] as'" + axisForStripped + "' ");
            }

            // Ranking needs each axis's list sets without calculated members. These are stored
            // here and later become the stripped-member SET definitions.
            if (this.m_view.ViewDefinition.Ranking.Count > 0)
            {
                // A single list uses the transformer's raw set of that list, not any _Complete set
                // with subtotals.
                if (currentAxis.DrilledLists.Count == 1)
                {
                    if (index == m_columns)
                    {
                        this.m_sStrippedColumnMembers = this.m_listTrafo.Set;
                    }
                    else if (index == this.m_rows)
                    {
                        this.m_sStrippedRowMembers = this.m_listTrafo.Set;
                    }
                }
                else if (currentAxis.DrilledLists.Count > 1)
                {
                    IEnumerator enu2 = currentAxis.DrilledLists.GetEnumerator();
                    enu2.MoveNext();
                    DrilledList strippedList = (DrilledList)enu2.Current;
                    string sStripped = strippedList.NamedSetName;
                    // namedSets holds one raw set per list. The first one stands for the first
                    // list, so the loop crossjoins the rest. Lists A, B, C give
                    // "CrossJoin(CrossJoin(A,b),c)", where A is the first list's NamedSetName.
                    IEnumerator enu3 = namedSets.GetEnumerator();
                    enu3.MoveNext();
                    while (enu2.MoveNext())
                    {
                        string sNextSet;
                        if (enu3.MoveNext())
                        {
                            sNextSet = (string)enu3.Current;
                        }
                        else
                        {
                            sNextSet = strippedList.NamedSetName;
                        }
                        strippedList = (DrilledList)enu2.Current;
                        sStripped = "CrossJoin(" + sStripped + "," + sNextSet + ")";
                    }
                    if (index == m_columns)
                    {
                        this.m_sStrippedColumnMembers = sStripped;
                    }
                    else if (index == this.m_rows)
                    {
                        this.m_sStrippedRowMembers = sStripped;
                    }
                } 

                m_sAxisContentForStrippedMembers.Remove(0, m_sAxisContentForStrippedMembers.Length);
            }

            // Dimension properties handling
            string sDimProp = GetDimensionPropertiesDefinition(index);
            if (sDimProp.Length > 0)
            {
                sDimProp = " DIMENSION PROPERTIES " + sDimProp;
            }

            string sAxisDims = null;

            // Transposed swaps the axis keywords only. The column axis keeps its place and
            // trailing comma in SELECT but is placed on rows.
            if (m_view.ViewDefinition.Presentation.Transposed)
            {
                if (index == m_columns)
                {
                    sAxisDims = " on rows, ";
                }
                else
                {
                    sAxisDims = " on columns ";
                }
            }
            else
            {
                if (index == m_columns)
                {
                    sAxisDims = " on columns, ";
                }
                else
                {
                    sAxisDims = " on rows ";
                }
            }

            IEnumerator enu = null;

            if (index == m_columns)
            {
                // The axis refers to its WITH set, so the set expression built above appears only
                // in m_sAxisNamedSets.
                m_sColumns = sNonEmpty + "[____Columns] " + sDimProp + sAxisDims;

                enu = definitionArray.GetEnumerator();
                enu.Reset();
                while (enu.MoveNext())
                {
                    m_sColumnsAxisDefinition.Append((string)enu.Current);
                }
                m_sColumnsAxisDefinition.Append(m_sColumns);
            }
            else if (index == m_rows)
            {
                m_sRows = sNonEmpty + "[____Rows] " + sDimProp + sAxisDims;

                enu = definitionArray.GetEnumerator();
                enu.Reset();
                while (enu.MoveNext())
                {
                    m_sRowsAxisDefinition.Append((string)enu.Current);
                }
                m_sRowsAxisDefinition.Append(m_sRows);
            }
            else
            {
                AlnoLix.Tools.Log.LOG.WriteInfo(500020, "IViewExecutor.GenerateAxis : wrong axis index" );
                throw new Exception();
            }

            // The list definitions also go into the shared WITH list, so they are emitted before
            // the axis sets that use them.
            enu = definitionArray.GetEnumerator();
            enu.Reset();
            while (enu.MoveNext())
            {
                m_sNamedSets.Add((string)enu.Current);
            }

        }

        /// <summary>
        /// Wraps sAxis in a filter that keeps only members with at least one non-zero cell against
        /// otherAxisSet. For Adomd, it uses the transformer's FilterZS function when the support
        /// level and the absence of calculations and multi-member slicers allow it. Otherwise it
        /// uses a portable Filter/Count or Max/Min form.
        /// </summary>
        private void ApplyZeroSuppression(Axis currentAxis, 
            ref string sAxis, 
            string sAxisStripped, 
            AxisFilter currentFilter, 
            Axis otherAxis, 
            string otherAxisSet)
        {
            if (currentFilter.ZeroSuppression)
            {
                if ((m_dataBase.Descriptor.Provider == ProviderType.Adomd) &&
                    (false == m_multipleSelectionOnSlicers)
                    )
                {
                    if ((currentAxis.AxisType == AxisType.Rows && !m_hasCalculationsOnRows) ||
                        (currentAxis.AxisType == AxisType.Columns && !m_hasCalculationsOnColumns)
                        )
                    {
                        // Support level Filter0 allows FilterZS to filter the axis directly
                        // against the other axis set.
                        if (m_listTrafo.IsNewFilterFunctionSupported() == FilterFunctionSupport.Filter0)
                        {
                            sAxis = "FilterZS(" + sAxis + "," + otherAxisSet + ")";
                            return;
                        }
                        else if (((((ArrayList)otherAxis.DrilledLists).Count > 1)
                                  && (m_listTrafo.IsNewFilterFunctionSupported() >= FilterFunctionSupport.FilterX))
                                  || ((((ArrayList)otherAxis.DrilledLists).Count == 1)
                                  && (m_listTrafo.IsNewFilterFunctionSupported() >= FilterFunctionSupport.Filter1)))
                        {
                            sAxis = "Filter(" + sAxis + ",Count(FilterZS(" + otherAxisSet + ")) > 0)";
                            return;
                        }
                    }
                }
                // With one list on the other axis the test is on the current measure:
                // "Filter(axis,Count(Filter(other,dimensions(0).CurrentMember <> 0)) > 0)".
                if (((ArrayList)otherAxis.DrilledLists).Count == 1)
                {
                    sAxis = "Filter(" + sAxis + ",Count(Filter(" + otherAxisSet + ",dimensions(0).CurrentMember <> 0)) > 0)";
                }
                else
                {
                    if (m_dataBase.Descriptor.Provider == ProviderType.Adomd)
                    {
                        sAxis = "Filter(" + sAxis + ",Count(Filter(";
                        sAxis = sAxis + otherAxisSet;
                        sAxis = sAxis + ",";
                        string sFilter = "";
                        // Builds the tuple of current members of the other axis's hierarchies in
                        // reverse list order. Hierarchies H0 and H1 give
                        // "H1.CurrentMember,H0.CurrentMember".
                        for (int i = ((ArrayList)otherAxis.DrilledLists).Count - 1; i >= 0; i--)
                        {
                            sFilter += ((DrilledList)((ArrayList)otherAxis.DrilledLists)[i]).ServerList.HierarchyUName;
                            sFilter += ".CurrentMember";
                            if (i != 0)
                            {
                                sFilter += ",";
                            }
                        }

                        // In dynamic mode the tuple value is read through CalculationPassValue
                        // with pass 1000 rather than directly.
                        if (m_listTrafo.DynamicMode)
                        {
                            sAxis = sAxis + "CalculationPassValue(";
                        }
                        sAxis = sAxis + "(";
                        sAxis = sAxis + sFilter;
                        sAxis = sAxis + ")";
                        
                        if (m_listTrafo.DynamicMode)
                        {
                            sAxis = sAxis + ", 1000)";
                        }
                        sAxis = sAxis + " <> 0)) > 0)";
                    }
                    else
                    {
                        sAxis = "Filter(" + sAxis;
                        sAxis = sAxis + ", Max(";
                        // Other providers compare Max and Min over the other axis set. The result
                        // is "Filter(axis, Max(other)<>0 or Min(other)<>0)", so a member whose
                        // maximum is zero but whose minimum is negative is kept.
                        for (int i = 0; i < 2; i++)
                        {
                            sAxis = sAxis + otherAxisSet;
                            if (i == 0)
                            {
                                sAxis = sAxis + ")<>0 or Min(";
                            }
                            else
                            {
                                sAxis = sAxis + ")<>0)";
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Builds the WHERE tuple from the slicers. A slicer with one selected member contributes
        /// that member. A slicer with several contributes a generated aggregation member, which
        /// also sets the multiple-selection flag. Slicers with no selection are skipped.
        /// </summary>
        protected void GenerateSlicer()
        {
            StringBuilder strBuild = new StringBuilder();

            m_multipleSelectionOnSlicers = false;

            foreach (Slicer slice in m_view.ViewDefinition.Slicers)
            {
                if (slice.SelectedMembers.Count != 0)
                {
                    if (slice.SelectedMembers.Count == 1)
                    {
                        strBuild.Append(((ArrayList)slice.SelectedMembers)[0] + ",  ");
                    }
                    else
                    {
                        m_multipleSelectionOnSlicers = true;

                        strBuild.Append(GenerateAggregationMember(slice)+",  ");
                    }
                }
            }

            if (strBuild.Length > 0)
            {
                // Each entry ends with ",  " (three characters). Removing two characters at
                // Length-3 drops the final comma and one space, so "[A].[x],  [B].[y],  " becomes
                // "[A].[x],  [B].[y] ".
                strBuild = strBuild.Remove(strBuild.Length - 3, 2);
                this.m_sSlicer = "( " + strBuild.ToString() + " ) ";
            }
            else
            {
                // No selected members leaves an empty slicer, which GenerateMDX turns into no
                // WHERE clause.
                this.m_sSlicer = strBuild.ToString();
            }
        }

        /// <summary>
        /// Defines a calculated member named after the slicer's hierarchy that applies the
        /// configured aggregation function to all selected members. It appends the definition to
        /// m_sSlicerNamedSets and returns the member name.
        /// </summary>
        protected string GenerateAggregationMember(Slicer slice)
        {
            string sName, sMemberName, sSet;

            sName = GenerateAggregationName(slice.ServerList.HierarchyUName.Value.ToString());

            sMemberName = "Member " + sName + " as'" + _sAggregationMethod + "({";
            foreach (string member in slice.SelectedMembers)
            {
                // Single quotes are doubled because the member expression sits inside single
                // quotes. On AdomdClient, double quotes are doubled as well.
                sSet = member.Replace("'", "''");
                if (this.m_dataBase.Descriptor.Provider == ProviderType.AdomdClient)
                {
                    sSet = sSet.Replace("\"", "\"\"");
                }
                sMemberName = sMemberName + sSet + ", ";
            }

            // remove last comma and blank
            sMemberName = sMemberName.Remove(sMemberName.Length - 2, 2);
            sMemberName = sMemberName + "})'";

            m_sSlicerNamedSets.Append(sMemberName);

            return sName;
        }

        /// <summary>
        /// Every slicer on the same hierarchy maps to the same member name,
        /// "&lt;hierarchy&gt;.[Multiple Selection]".
        /// </summary>
        protected string GenerateAggregationName(string hierName)
        {
            return (hierName + ".[Multiple Selection]");
        }

        /// <summary>
        /// Chooses the CELL PROPERTIES clause. Rlap gets none. Client formatting gets colours and
        /// format strings when forced, otherwise format_string,value on AdomdClient or just value.
        /// Provider formatting gets formatted_value,value. Anything else gets value.
        /// </summary>
        protected void GenerateCellProperties()
        {
            if (this.m_dataBase.Descriptor.Provider == ProviderType.Rlap)
            {
                this.m_sCellProperties = "";
                return;
            }
            if (true == this.m_view.ViewDefinition.Formatting.Type.Equals(FormattingType.UseClientFormatting))
            {
                if (this.m_fForceFormatStringUsage)
                {
                    this.m_sCellProperties = " CELL PROPERTIES back_color,fore_color,format_string,cell_evaluation_list,value ";
                }
                else
                {
                    //On AdomdClient the format string must always be corrected, because it may not contain CHAR(0)
                    if (DatabaseInterfaces.ProviderType.AdomdClient == (DatabaseInterfaces.ProviderType)this.m_dataBase.Descriptor.Provider)
                    {
                        this.m_sCellProperties = " CELL PROPERTIES format_string,value ";
                    }
                    else
                    {
                        this.m_sCellProperties = " CELL PROPERTIES value ";
                    }

                    
                }
            }
            else
            {
                if (true == this.m_view.ViewDefinition.Formatting.Type.Equals(FormattingType.UseProviderFormatting))
                {
                    this.m_sCellProperties = " CELL PROPERTIES formatted_value,value ";
                }
                else
                {
                    this.m_sCellProperties = " CELL PROPERTIES value ";
                }
            }
        }

        /// <summary>
        /// Builds one named cell calculation per exception range. Percent ranges and gradient
        /// ranges first trigger the Max/Min subtotal members. If any range is in percent, a
        /// normalising calculation is put in front of all of them.
        /// </summary>
        protected void GenerateExceptionRanges()
        {
            bool bPercentLimits = false;

            m_sExceptionRanges = "";

            for (int i = 0; i < ((ArrayList)m_view.ViewDefinition.ExceptionRanges.ExceptionRange).Count; i++)
            {
                ExceptionRange range = (ExceptionRange)((ArrayList)m_view.ViewDefinition.ExceptionRanges.ExceptionRange)[i];
                if ((range.ValueType == BoundaryType.Percent) || (range.ColorType == ColorType.Gradient))
                {
                    if (range.ValueType == BoundaryType.Percent)
                        bPercentLimits = true;
                    // Safe to call once per range, because m_bSubTotalsCreated makes every call
                    // after the first one do nothing.
                    GenerateSubTotals();
                }

                m_sExceptionRanges += GenerateExceptionRangeNamedSet(i);
            }
            if (true == bPercentLimits)
            {
                // Rewrites each cell's value, at pass 1003, to its relative position between the
                // Min and Max subtotal tuples. With min 10, max 50 and a value of 30 the result is
                // 20/40 = 0.5. The range conditions read this value at the same pass.
                m_sExceptionRanges = " CELL CALCULATION [____EReportCondition] for '({})' as 'CalculationPassValue(Abs(Dimensions(0).CurrentMember-(" + m_sSubTotalMins +
                                     "))/((" + m_sSubTotalMaxs + ")-(" + m_sSubTotalMins + ")),1001)'," +
                                     "Calculation_Pass_Number=1003, SOLVE_ORDER=1003 " + m_sExceptionRanges;
            }
        }

        /// <summary>
        /// Emits the stripped-member sets, then one ranking cell calculation per rank from Count
        /// down to 1. The rank cell calculation is appended to the stripped-member text, so it
        /// comes before the per-rank calculations in the query.
        /// </summary>
        protected void GenerateRanking()
        {
            GenerateStrippedMembers();
            int rankIndex = this.m_view.ViewDefinition.Ranking.Count;
            while (rankIndex > 0)
            {
                GenerateRankingNamedSet(rankIndex);
                rankIndex--;
            }
            if (this.m_view.ViewDefinition.Ranking.Count > 0)
            {
                // The "as'" opened here is closed by the quote at the start of the string returned
                // by GenerateRankingCondition.
                this.m_sStrippedMembers = this.m_sStrippedMembers + " CELL CALCULATION [____Ranking] for '({})' as'" + this.GenerateRankingCondition();
            }
        }

        /// <summary>
        /// Applied whenever ranking or exception ranges are active, at a pass and solve order after
        /// the other presentation calculations.
        /// </summary>
        protected void GeneratePresentationRest()
        {      
            m_sPresentationRest = " CELL CALCULATION [____PresenationRest] for '({})' as' CalculationPassValue(Dimensions(0).CurrentMember,1002)'";

            m_sPresentationRest += ",Calculation_Pass_Number=1005 ";
            m_sPresentationRest += ", SOLVE_ORDER=1005";
        }

        /// <summary>
        /// Both sets use the values stored by GenerateAxis, which only fills them when ranking has
        /// a count above zero, as GenerateMDX requires before calling this.
        /// </summary>
        protected void GenerateStrippedMembers()
        {
            this.m_sStrippedMembers = "  SET [___AxisRowsStrippedCalculatedMembers] as '" + this.m_sStrippedRowMembers + "' ";
            this.m_sStrippedMembers = this.m_sStrippedMembers + "  SET [___AxisColumnsStrippedCalculatedMembers] as '" + this.m_sStrippedColumnMembers + "' ";
        }

        /// <summary>
        /// Builds a Rank expression for a tuple of current members against a TopCount or
        /// BottomCount of the stripped sets, ordered by the value at pass 1002. Example for
        /// TopNOfColumns with hierarchies [A] and [B] and a count of 3: "Rank((
        /// [A].CurrentMember,[B].CurrentMember), TopCount([___AxisRowsStrippedCalculatedMembers],
        /// 3, CalculationPassValue(...)))".
        /// </summary>
        protected string GenerateRankingCondition()
        {
            string sRank = "Rank(( ";
            string sTuple = "";
            int i = 0;
            // The axes are taken by position 0 and 1, not through m_columns and m_rows. "Columns"
            // rankings use the lists of position 0 and rank within the rows' stripped set.
            Axis firstAxis = (Axis)this.m_view.ViewDefinition.Axes[0];
            Axis secondAxis = (Axis)this.m_view.ViewDefinition.Axes[1];
            switch (this.m_view.ViewDefinition.Ranking.Type)
            {
                case RankingType.LastNOfColumns:
                    {
                        for (i = 0; i < firstAxis.DrilledLists.Count; i++)
                        {
                            DrilledList drilledList = (DrilledList)firstAxis.DrilledLists[i];
                            sTuple = sTuple + drilledList.ServerList.HierarchyUName + ".CurrentMember,";
                        }
                        // Drops the trailing comma of the last "CurrentMember,".
                        sTuple = sTuple.Remove(sTuple.Length - 1, 1);
                        sTuple = sTuple + "),";
                        sTuple = sTuple + " BottomCount([___AxisRowsStrippedCalculatedMembers], " + this.m_view.ViewDefinition.Ranking.Count.ToString();
                        break;
                    }
                case RankingType.LastNOfRows:
                    {
                        for (i = 0; i < secondAxis.DrilledLists.Count; i++)
                        {
                            DrilledList drilledList = (DrilledList)secondAxis.DrilledLists[i];
                            sTuple = sTuple + drilledList.ServerList.HierarchyUName + ".CurrentMember,";
                        }
                        sTuple = sTuple.Remove(sTuple.Length - 1, 1);
                        sTuple = sTuple + "),";
                        sTuple = sTuple + " BottomCount([___AxisColumnsStrippedCalculatedMembers], " + this.m_view.ViewDefinition.Ranking.Count.ToString();
                        break;
                    }
                case RankingType.TopNOfColumns:
                    {
                        for (i = 0; i < firstAxis.DrilledLists.Count; i++)
                        {
                            DrilledList drilledList = (DrilledList)firstAxis.DrilledLists[i];
                            sTuple = sTuple + drilledList.ServerList.HierarchyUName + ".CurrentMember,";
                        }
                        sTuple = sTuple.Remove(sTuple.Length - 1, 1);
                        sTuple = sTuple + "),";
                        sTuple = sTuple + " TopCount([___AxisRowsStrippedCalculatedMembers], " + this.m_view.ViewDefinition.Ranking.Count.ToString();
                        break;
                    }
                case RankingType.TopNOfRows:
                    {
                        for (i = 0; i < secondAxis.DrilledLists.Count; i++)
                        {
                            DrilledList drilledList = (DrilledList)secondAxis.DrilledLists[i];
                            sTuple = sTuple + drilledList.ServerList.HierarchyUName + ".CurrentMember,";
                        }
                        sTuple = sTuple.Remove(sTuple.Length - 1, 1);
                        sTuple = sTuple + "),";
                        sTuple = sTuple + " TopCount([___AxisColumnsStrippedCalculatedMembers], " + this.m_view.ViewDefinition.Ranking.Count.ToString();
                        break;
                    }
                // Table rankings combine the hierarchies of both axes into one tuple and rank
                // across the crossjoin of both stripped sets.
                case RankingType.LastNOfTable:
                    {
                        for (i = 0; i < firstAxis.DrilledLists.Count; i++)
                        {
                            DrilledList drilledList = (DrilledList)firstAxis.DrilledLists[i];
                            sTuple = sTuple + drilledList.ServerList.HierarchyUName + ".CurrentMember,";
                        }
                        for (i = 0; i < secondAxis.DrilledLists.Count; i++)
                        {
                            DrilledList drilledList = (DrilledList)secondAxis.DrilledLists[i];
                            sTuple = sTuple + drilledList.ServerList.HierarchyUName + ".CurrentMember,";
                        }
                        sTuple = sTuple.Remove(sTuple.Length - 1, 1);
                        sTuple = sTuple + "),";
                        sTuple = sTuple + " BottomCount(CrossJoin([___AxisRowsStrippedCalculatedMembers],[___AxisColumnsStrippedCalculatedMembers]), " + this.m_view.ViewDefinition.Ranking.Count.ToString();
                        break;
                    }
                case RankingType.TopNOfTable:
                    {
                        for (i = 0; i < firstAxis.DrilledLists.Count; i++)
                        {
                            DrilledList drilledList = (DrilledList)firstAxis.DrilledLists[i];
                            sTuple = sTuple + drilledList.ServerList.HierarchyUName + ".CurrentMember,";
                        }
                        for (i = 0; i < secondAxis.DrilledLists.Count; i++)
                        {
                            DrilledList drilledList = (DrilledList)secondAxis.DrilledLists[i];
                            sTuple = sTuple + drilledList.ServerList.HierarchyUName + ".CurrentMember,";
                        }
                        sTuple = sTuple.Remove(sTuple.Length - 1, 1);
                        sTuple = sTuple + "),";
                        sTuple = sTuple + " TopCount(CrossJoin([___AxisRowsStrippedCalculatedMembers],[___AxisColumnsStrippedCalculatedMembers]), " + this.m_view.ViewDefinition.Ranking.Count.ToString();
                        break;
                    }
            }
            // The closing parentheses end CalculationPassValue, then TopCount or BottomCount, then
            // Rank. The quote ends the cell calculation expression.
            return (sRank + sTuple + ", CalculationPassValue(Dimensions(0).CurrentMember, 1002)))', Calculation_Pass_Number=1004, SOLVE_ORDER=1004 ");
        }

        /// <summary>
        /// One cell calculation per rank position. It applies when the rank computed at pass 1004
        /// equals index, shows the pass-1002 value prefixed with the rank, and uses the
        /// ranked-value colours.
        /// </summary>
        protected void GenerateRankingNamedSet(int index)
        {
            string sName = "[____PresentationRanking" + index.ToString() + "]";
            string sExpression = "'CalculationPassValue(Dimensions(0).CurrentMember, 1002)',";
            string sCondition = "Condition='CalculationPassValue(Dimensions(0).CurrentMember, 1004)=" + index.ToString() + "',";
            string sFormat = null;
            // Plain sums get a number format. Every other result type shows ratios, so those
            // values get a percent format.
            if (this.m_view.ViewDefinition.Presentation.ResultType == ResultType.NoSums)
            {
                sFormat = "#,#0.00";
            }
            else
            {
                sFormat = "0.00%";
            }
            string sProperties = "Back_Color='" + this.GenerateColor(this.m_view.ViewDefinition.Ranking.BColorRankedValues) + "', Fore_Color='" + this.GenerateColor(this.m_view.ViewDefinition.Ranking.FColorRankedValues) + "', ";
            // For index 2 without sums this produces format_string='"2)"* #,#0.00;"2)"* -#,#0.00'.
            // The negative section repeats the prefix and adds a minus sign.
            sProperties = sProperties + "format_string='\"" + index.ToString() + ")\"* " + sFormat + ";\"" + index.ToString() + ")\"* -" + sFormat + "',";
            sProperties = sProperties + "Calculation_pass_number=2005, SOLVE_ORDER=1005";
            this.m_sRanking = this.m_sRanking + "   CELL CALCULATION " + sName + " for '({})' as " + sExpression + " " + sCondition + " " + sProperties;
        }

        /// <summary>
        /// Builds the Max and Min subtotal members for every list on both axes, going from axis 1
        /// down to axis 0, at most once per query. It then trims the trailing ", " from both name
        /// lists, which assumes at least one list exists.
        /// </summary>
        protected void GenerateSubTotals()
        {
            if (!this.m_bSubTotalsCreated)
            {
                this.m_sSubTotalMaxs = new StringBuilder();
                this.m_sSubTotalMins = new StringBuilder();
                // Replaces the builder that Init created, so m_sSubTotals holds only the Max/Min
                // members after this runs.
                this.m_sSubTotals = new StringBuilder();
                for (int axisIndex = 1; axisIndex >= 0; axisIndex--)
                {
                    Axis axis = (Axis)this.m_view.ViewDefinition.Axes[axisIndex];
                    foreach (DrilledList drilledList in axis.DrilledLists)
                    {
                        this.TransformList(drilledList);
                        this.GenerateSubTotalMembers(drilledList);
                    }
                }
                this.m_sSubTotalMaxs = this.m_sSubTotalMaxs.Remove(this.m_sSubTotalMaxs.Length - 2, 2);
                this.m_sSubTotalMins = this.m_sSubTotalMins.Remove(this.m_sSubTotalMins.Length - 2, 2);
            }
            this.m_bSubTotalsCreated = true;
        }

        /// <summary>
        /// Builds the named cell calculation for one exception range. The name is 1-based, so range
        /// 0 becomes [____PresentationExeceptionRange1]. The calculation keeps the pass-1002 value
        /// and sets colours and format when the range condition holds.
        /// </summary>
        protected string GenerateExceptionRangeNamedSet(int index)
        {
            string sMeasure;
            ExceptionRange range = (ExceptionRange)this.m_view.ViewDefinition.ExceptionRanges.ExceptionRange[index];
            index++;
            string sName = "[____PresentationExeceptionRange" + index.ToString() + "]";
            // An empty measure or one containing "<current measure>" tests the current measure. A
            // bare name such as "Sales" is bracketed to "[Sales]". Anything already containing a
            // bracket is used as given.
            if ((range.Measure != null) && (range.Measure.Length > 0))
            {
                if (range.Measure.IndexOf("<current measure>") >= 0)
                {
                    sMeasure = "Dimensions(0).CurrentMember";
                }
                else if (range.Measure.IndexOf("[") < 0)
                {
                    sMeasure = "[" + range.Measure + "]";
                }
                else
                {
                    sMeasure = range.Measure;
                }
            }
            else
            {
                sMeasure = "Dimensions(0).CurrentMember";
            }
            string sCondition = this.GenerateConditionForExceptionRanking(range, sMeasure);
            string sProperties = "";
            // Constant colours are used for Constant ranges and for every condition except
            // Between. So a colour gradient is only produced for Between ranges with differing
            // colours.
            if (((range.ColorType == ColorType.Constant) || Equals(range.Condition, ComparisonOperator.Equal)) || (Equals(range.Condition, ComparisonOperator.GreaterOrEqual) || Equals(range.Condition, ComparisonOperator.GreaterThan)) || (Equals(range.Condition, ComparisonOperator.LessOrEqual) || Equals(range.Condition, ComparisonOperator.LessThan)) || ((Equals(range.Condition, ComparisonOperator.Unequal) || Equals(range.Condition, ComparisonOperator.NotBetween))))
            {
                sProperties = ", Back_Color='" + this.GenerateColor(range.BColorBegin) + "', Fore_Color='" + this.GenerateColor(range.FColorBegin) + "'";
                if (this.m_view.ViewDefinition.Formatting.Type == FormattingType.UseClientFormatting)
                {
                    if (this.m_view.ViewDefinition.Presentation.ResultType == ResultType.NoSums)
                    {
                        sProperties = sProperties + ", Format_String='Standard'";
                    }
                    else
                    {
                        sProperties = sProperties + ", Format_String='0.00%'";
                    }
                }
                sProperties = sProperties + ", Calculation_Pass_Number=1005";
            }
            else if (range.ValueType == BoundaryType.Percent)
            {
                // Percent bounds become fractions. Current-culture ToString may use a decimal
                // comma, so commas are replaced, for example 12.5 becoming "0.125" instead of
                // "0,125".
                string sLBound = (range.LBound / 100.0).ToString();
                string sUBound = (range.UBound / 100.0).ToString();
                sLBound = sLBound.Replace(',', '.');
                sUBound = sUBound.Replace(',', '.');
                // Per colour component, the MDX takes the begin colour's byte
                // (int(c)-int(c/256)*256 for the lowest byte, then c/256 and c/256/256 for the
                // next ones) and adds the cell's fraction within the bounds times the
                // end-minus-begin difference. For percent ranges that fraction is further scaled
                // between the Min and Max subtotal tuples.
                sProperties = ", Back_Color='" +
                    "RGB(abs((int(" + this.GenerateColor(range.BColorBegin) + ")-int(" + this.GenerateColor(range.BColorBegin) + "/256)*256)" +
                    "+(((Dimensions(0).CurrentMember-" + sLBound + ")/(" + sUBound + "-" + sLBound + "))" +
                    "-(" + this.m_sSubTotalMins + "))/((" + this.m_sSubTotalMaxs + ")-(" + this.m_sSubTotalMins + "))" +
                    "*((int(" + this.GenerateColor(range.BColorEnd) + ")-int(" + this.GenerateColor(range.BColorEnd) + "/256)*256)" +
                    "-(int(" + this.GenerateColor(range.BColorBegin) + ")-int(" + this.GenerateColor(range.BColorBegin) + "/256)*256)))" +
                    ", abs((int(" + this.GenerateColor(range.BColorBegin) + "/256)-int(" + this.GenerateColor(range.BColorBegin) + "/256/256)*256)" +
                    "+(((Dimensions(0).CurrentMember-" + sLBound + ")/(" + sUBound + " - " + sLBound + "))" +
                    "-(" + this.m_sSubTotalMins + "))/((" + this.m_sSubTotalMaxs + ")-(" + this.m_sSubTotalMins + "))" +
                    "*((int(" + this.GenerateColor(range.BColorEnd) + "/256)-int(" + this.GenerateColor(range.BColorEnd) + "/256/256)*256)" +
                    "-(int(" + this.GenerateColor(range.BColorBegin) + "/256)-int(" + this.GenerateColor(range.BColorBegin) + "/256/256)*256)))" +
                    ",abs((int(" + this.GenerateColor(range.BColorBegin) + "/256/256)-int(" + this.GenerateColor(range.BColorBegin) + "/256/256/256)*256)" +
                    "+(((Dimensions(0).CurrentMember-" + sLBound + ")/(" + sUBound + "-" + sLBound + "))" +
                    "-(" + this.m_sSubTotalMins + "))/((" + this.m_sSubTotalMaxs + ")-(" + this.m_sSubTotalMins + "))" +
                    "*((int(" + this.GenerateColor(range.BColorEnd) + "/256/256)-int(" + this.GenerateColor(range.BColorEnd) + " /256/256/256)*256)" +
                    "-(int(" + this.GenerateColor(range.BColorBegin) + "/256/256)-int(" + this.GenerateColor(range.BColorBegin) + "/256/256/256)*256))))'" +
                    ", Fore_Color='" +
                    "RGB(abs((int(" + this.GenerateColor(range.FColorBegin) + ")-int(" + this.GenerateColor(range.FColorBegin) + "/256)*256)" +
                    "+(((Dimensions(0).CurrentMember-" + sLBound + ")/(" + sUBound + "-" + sLBound + "))" +
                    "-(" + this.m_sSubTotalMins + "))/((" + this.m_sSubTotalMaxs + ")-(" + this.m_sSubTotalMins + "))" +
                    "*((int(" + this.GenerateColor(range.FColorEnd) + ")-int(" + this.GenerateColor(range.FColorEnd) + "/256)*256)" +
                    "-(int(" + this.GenerateColor(range.FColorBegin) + ")-int(" + this.GenerateColor(range.FColorBegin) + "/256)*256)))" +
                    ",abs((int(" + this.GenerateColor(range.FColorBegin) + "/256)-int(" + this.GenerateColor(range.FColorBegin) + "/256/256)*256)" +
                    "+(((Dimensions(0).CurrentMember-" + sLBound + ")/(" + sUBound + "-" + sLBound + "))" +
                    "-(" + this.m_sSubTotalMins + "))/((" + this.m_sSubTotalMaxs + ")-(" + this.m_sSubTotalMins + "))" +
                    "*((int(" + this.GenerateColor(range.FColorEnd) + "/256)-int(" + this.GenerateColor(range.FColorEnd) + "/256/256)*256)" +
                    "-(int(" + this.GenerateColor(range.FColorBegin) + "/256)-int(" + this.GenerateColor(range.FColorBegin) + "/256/256)*256)))" +
                    ",abs((int(" + this.GenerateColor(range.FColorBegin) + "/256/256)-int(" + this.GenerateColor(range.FColorBegin) + "/256/256/256)*256)" +
                    "+(((Dimensions(0).CurrentMember-" + sLBound + ")/(" + sUBound + "-" + sLBound + "))" +
                    "-(" + this.m_sSubTotalMins + "))/((" + this.m_sSubTotalMaxs + ")-(" + this.m_sSubTotalMins + "))" +
                    "*((int(" + this.GenerateColor(range.FColorEnd) + "/256/256)-int(" + this.GenerateColor(range.FColorEnd) + "/256/256/256)*256)" +
                    "-(int(" + this.GenerateColor(range.FColorBegin) + "/256/256)-int(" + this.GenerateColor(range.FColorBegin) + "/256/256/256)*256))))'";
                if (this.m_view.ViewDefinition.Formatting.Type == FormattingType.UseClientFormatting)
                {
                    if (this.m_view.ViewDefinition.Presentation.ResultType == ResultType.NoSums)
                    {
                        sProperties = sProperties + ", Format_String='Standard'";
                    }
                    else
                    {
                        sProperties = sProperties + ", Format_String='0.00%'";
                    }
                }
                sProperties = sProperties + ", Calculation_Pass_Number=1005";
            }
            else if (range.ValueType == BoundaryType.Absolute)
            {
                // Absolute gradients use the raw bounds. With bounds 0 and 100, a cell value of 25
                // and a low byte running from 0 to 200, the low byte becomes 0 + 0.25 * 200 = 50.
                string sLBound = range.LBound.ToString();
                string sUBound = range.UBound.ToString();
                sLBound = sLBound.Replace(',', '.');
                sUBound = sUBound.Replace(',', '.');
                sProperties = ", Back_Color='" +
                    "RGB(abs((int(" + this.GenerateColor(range.BColorBegin) + ")-int(" + this.GenerateColor(range.BColorBegin) + "/256)*256)" +
                    "+(((Dimensions(0).CurrentMember-" + sLBound + ")/(" + sUBound + "-" + sLBound + ")))" +
                    "*((int(" + this.GenerateColor(range.BColorEnd) + ")-int(" + this.GenerateColor(range.BColorEnd) + "/256)*256)" +
                    "-(int(" + this.GenerateColor(range.BColorBegin) + ")-int(" + this.GenerateColor(range.BColorBegin) + "/256)*256)))" +
                    ", abs((int(" + this.GenerateColor(range.BColorBegin) + "/256)-int(" + this.GenerateColor(range.BColorBegin) + "/256/256)*256)" +
                    "+(((Dimensions(0).CurrentMember-" + sLBound + ")/(" + sUBound + " - " + sLBound + ")))" +
                    "*((int(" + this.GenerateColor(range.BColorEnd) + "/256)-int(" + this.GenerateColor(range.BColorEnd) + "/256/256)*256)" +
                    "-(int(" + this.GenerateColor(range.BColorBegin) + "/256)-int(" + this.GenerateColor(range.BColorBegin) + "/256/256)*256)))" +
                    ", abs((int( " + this.GenerateColor(range.BColorBegin) + "/256/256)-int(" + this.GenerateColor(range.BColorBegin) + "/256/256/256)*256)" +
                    "+(((Dimensions(0).CurrentMember-" + sLBound + ")/(" + sUBound + "-" + sLBound + ")))" +
                    "*((int(" + this.GenerateColor(range.BColorEnd) + "/256/256)-(int(" + this.GenerateColor(range.BColorEnd) + "/256/256/256)*256)" +
                    "-int(" + this.GenerateColor(range.BColorBegin) + "/256/256)-int(" + this.GenerateColor(range.BColorBegin) + "/256/256/256)*256))))'" +
                    ", Fore_Color='" +
                    "RGB(abs((int(" + this.GenerateColor(range.FColorBegin) + ")-int(" + this.GenerateColor(range.FColorBegin) + "/256)*256)" +
                    "+(((Dimensions(0).CurrentMember-" + sLBound + ")/(" + sUBound + "-" + sLBound + ")))" +
                    "*((int(" + this.GenerateColor(range.FColorEnd) + ")-int(" + this.GenerateColor(range.FColorEnd) + "/256)*256)" +
                    "-(int(" + this.GenerateColor(range.FColorBegin) + ")-int(" + this.GenerateColor(range.FColorBegin) + "/256)*256)))" +
                    ", abs((int(" + this.GenerateColor(range.FColorBegin) + "/256)-int(" + this.GenerateColor(range.FColorBegin) + "/256/256)*256)" +
                    "+(((Dimensions(0).CurrentMember-" + sLBound + ")/(" + sUBound + " - " + sLBound + ")))" +
                    "*((int(" + this.GenerateColor(range.FColorEnd) + "/256)-int(" + this.GenerateColor(range.FColorEnd) + "/256/256)*256)" +
                    "-(int(" + this.GenerateColor(range.FColorBegin) + "/256)-int(" + this.GenerateColor(range.FColorBegin) + "/256/256)*256)))" +
                    ", abs((int( " + this.GenerateColor(range.FColorBegin) + "/256/256)-int(" + this.GenerateColor(range.FColorBegin) + "/256/256/256)*256)" +
                    "+(((Dimensions(0).CurrentMember-" + sLBound + ")/(" + sUBound + "-" + sLBound + ")))" +
                    "*((int(" + this.GenerateColor(range.FColorEnd) + "/256/256)-(int(" + this.GenerateColor(range.FColorEnd) + "/256/256/256)*256)" +
                    "-int(" + this.GenerateColor(range.FColorBegin) + "/256/256)-int(" + this.GenerateColor(range.FColorBegin) + "/256/256/256)*256))))'";

                if (this.m_view.ViewDefinition.Formatting.Type == FormattingType.UseClientFormatting)
                {
                    if (this.m_view.ViewDefinition.Presentation.ResultType == ResultType.NoSums)
                    {
                        sProperties = sProperties + ", Format_String='Standard'";
                    }
                    else
                    {
                        sProperties = sProperties + ", Format_String='0.00%'";
                    }
                }
                sProperties = sProperties + ", Calculation_Pass_Number=1005";
            }

            // The calculation keeps the pass-1002 value and only adds the condition, colours and
            // format, at solve order 1005.
            return ("CELL CALCULATION " + sName + " for '({})' as  'CalculationPassValue(Dimensions(0).CurrentMember,1002)' ," +
                    sCondition + " " +
                    sProperties + ", SOLVE_ORDER=1005 ");
        }

        /// <summary>
        /// Produces the MDX text "RGB(r, g, b)" from the colour's components, for example "RGB(255,
        /// 0, 0)".
        /// </summary>
        protected string GenerateColor(Color color)
        {
            return ("RGB(" + color.Red.ToString() + ", " + color.Green.ToString() + ", " + color.Blue.ToString() + ")");
        }

        /// <summary>
        /// Builds the "Condition='...'" clause that compares the measure's pass-1003 value with the
        /// bounds. Only Between and NotBetween use the upper bound. Undefined throws, and any other
        /// operator leaves just "Condition=".
        /// </summary>
        protected string GenerateConditionForExceptionRanking(ExceptionRange exceptionRange, string measureName)
        {
            string sExceptionRange = "Condition=";
            string sLBound, sUBound;

            // Percent bounds are divided by 100 to match the normalised pass-1003 values. Decimal
            // commas are replaced with dots in both branches.
            if (exceptionRange.ValueType == BoundaryType.Percent)
            {
                double d = exceptionRange.LBound / 100;
                sLBound = d.ToString();
                d = exceptionRange.UBound / 100;
                sUBound = d.ToString();
                sLBound = sLBound.Replace(',', '.');
                sUBound = sUBound.Replace(',', '.');
            }
            else
            {
                double d = exceptionRange.LBound;
                sLBound = d.ToString();
                sUBound = exceptionRange.UBound.ToString();
                sLBound = sLBound.Replace(',', '.');
                sUBound = sUBound.Replace(',', '.');
            }

            switch (exceptionRange.Condition)
            {
                case ComparisonOperator.Between:
                    // Between with bounds 10 and 20 on [Sales] gives
                    // "Condition='CalculationPassValue([Sales], 1003) >= 10 AND
                    // CalculationPassValue([Sales], 1003) <= 20'".
                    sExceptionRange = sExceptionRange +
                                      "'CalculationPassValue(" + measureName + ", 1003) >= " + sLBound + " AND CalculationPassValue(" + measureName +
                                      ", 1003) <= " + sUBound + "'";
                    break;

                case ComparisonOperator.NotBetween:
                    sExceptionRange = sExceptionRange +
                                      "'CalculationPassValue(" + measureName + ", 1003) < " + sLBound + " OR CalculationPassValue(" + measureName +
                                      ", 1003) > " + sUBound + "'";
                    break;

                case ComparisonOperator.Equal:
                    sExceptionRange = sExceptionRange + "'CalculationPassValue(" + measureName + ", 1003) = " + sLBound + "'";
                    break;

                case ComparisonOperator.GreaterOrEqual:
                    sExceptionRange = sExceptionRange + "'CalculationPassValue(" + measureName + ", 1003) >= " + sLBound + "'";
                    break;

                case ComparisonOperator.GreaterThan:
                    sExceptionRange = sExceptionRange + "'CalculationPassValue(" + measureName + ", 1003) > " + sLBound + "'";
                    break;

                case ComparisonOperator.LessOrEqual:
                    sExceptionRange = sExceptionRange + "'CalculationPassValue(" + measureName + ", 1003) <= " + sLBound + "'";
                    break;

                case ComparisonOperator.LessThan:
                    sExceptionRange = sExceptionRange + "'CalculationPassValue(" + measureName + ", 1003) < " + sLBound + "'";
                    break;

                case ComparisonOperator.Unequal:
                    sExceptionRange = sExceptionRange + "'CalculationPassValue(" + measureName + ", 1003) <> " + sLBound + "'";
                    break;

                case ComparisonOperator.Undefined:
                    throw new DWCoreException("None comparison operator");
            }
            return sExceptionRange;
        }

        /// <summary>
        /// Example: "[Product]" gives "[Product].[SubTotalMax_]" or "[Product].[SubTotalMin_]".
        /// There is one fixed name per hierarchy.
        /// </summary>
        protected string GenerateSubTotalMemberName(string hierName, bool max)
        {
            string sSubTotalName;

            if (max)
            {
                sSubTotalName = hierName + ".[SubTotalMax_]";
            }
            else
            {
                sSubTotalName = hierName + ".[SubTotalMin_]";
            }

            return (sSubTotalName);
        }

        /// <summary>
        /// Adds the list's hierarchy to the Max/Min name lists and defines hidden-on-AdomdClient
        /// members holding the Max and Min of the list's set. The set is read back through
        /// StrToSet(CStr(...)) of the hierarchy-qualified set name.
        /// </summary>
        protected void GenerateSubTotalMembers(DrilledList list)
        {
            // Re-transforms the list so that m_listTrafo.Set refers to this list when the
            // definitions below are built.
            this.TransformList(list);

            m_sSubTotalMaxs.Append(	GenerateSubTotalMemberName(list.ServerList.HierarchyUName, true) + ", ");
            m_sSubTotalMins.Append( GenerateSubTotalMemberName(list.ServerList.HierarchyUName, false) + ", ");

            string sSubTotalDefinition;

            sSubTotalDefinition = "MEMBER " + GenerateSubTotalMemberName(list.ServerList.HierarchyUName, true) + " as  'Max( {" +
            "Hierarchize(StrToSet(CStr(" + list.ServerList.HierarchyUName + "." + m_listTrafo.Set + ")))" +
            "})' ";

            if (this.m_dataBase.Descriptor.Provider == ProviderType.AdomdClient)
            {
                sSubTotalDefinition += ", visible=0 ";
            }

          
            m_sSubTotals.Append(sSubTotalDefinition);

            sSubTotalDefinition = "MEMBER " + GenerateSubTotalMemberName(list.ServerList.HierarchyUName, false) + " as 'Min( {" +
            "Hierarchize(StrToSet(CStr(" + list.ServerList.HierarchyUName + "." + m_listTrafo.Set + ")))" +
            "})' ";
            if (this.m_dataBase.Descriptor.Provider == ProviderType.AdomdClient)
            {
                sSubTotalDefinition += ", visible=0 ";
            }

          
            m_sSubTotals.Append(sSubTotalDefinition);
        }

        /// <summary>
        /// Inserts "____" after the first character: "[Product]" becomes "[____Product]".
        /// </summary>
        protected string GenerateNamedSetName(string hierachyName)
        {
            return (hierachyName.Insert(1, "____"));
        }

        protected string GenerateNamedSetDefinition(string set, string setName, string hierarchyUName, bool fHasSubtotals)
        {
            return "";
        }

        /// <summary>
        /// Creates the SubTotalSum_ members needed by the result type, then the scaled-values
        /// calculation. Percent of columns sums along the row axis lists, percent of rows along the
        /// column axis lists, and table and index types along both.
        /// </summary>
        protected void GeneratePresentationType()
        {
            this.m_sSumSubTotals = new StringBuilder();
            this.m_sPresentation = new StringBuilder();

            int index = 0;
            switch (this.m_view.ViewDefinition.Presentation.ResultType)
            {
                case ResultType.PercentOfColumns:
                    this.GenerateSumSubTotals((Axis)this.m_view.ViewDefinition.Axes[this.m_rows]);
                    break;

                case ResultType.PercentOfRows:
                    this.GenerateSumSubTotals((Axis)this.m_view.ViewDefinition.Axes[this.m_columns]);
                    break;

                case ResultType.PercentOfTable:
                    this.GenerateSumSubTotals((Axis)this.m_view.ViewDefinition.Axes[this.m_columns]);
                    this.GenerateSumSubTotals((Axis)this.m_view.ViewDefinition.Axes[this.m_rows]);
                    break;

                case ResultType.IndexOfExpectedValues:
                    this.GenerateSumSubTotals((Axis)this.m_view.ViewDefinition.Axes[this.m_columns]);
                    // For IndexOfExpectedValues, index records how many sum members belong to the
                    // column axis, so the formula can split column sums from row sums.
                    index = this.m_alSubTotalsSum.Count;
                    this.GenerateSumSubTotals((Axis)this.m_view.ViewDefinition.Axes[this.m_rows]);
                    break;
            }
            this.GenerateScaledValuesCondition(index);
        }

        /// <summary>
        /// Divides each cell by a formula built from the SubTotalSum_ members, evaluated at pass
        /// 1001 and shown as a percentage. It needs at least one sum member in m_alSubTotalsSum.
        /// </summary>
        protected void GenerateScaledValuesCondition(int iColumnsdimsCount)
        {
            m_sPresentation.Append(" CELL CALCULATION [_____ScaledValues] for '({})' as ' CalculationPassValue(Dimensions(0).CurrentMember / ( ");

            string sSumDefinition = "";
            string sSumDivisor = "";
            string sSumRest = "";
            string sFormula = "";

            // The joined names, placed inside parentheses, form a tuple. With iColumnsdimsCount
            // above zero, the first entries form the column tuple and the rest form the row tuple.
            for (int i = 0; i < m_alSubTotalsSum.Count; i++)
            {
                sSumDefinition = sSumDefinition + ((string)m_alSubTotalsSum[i]) + ", ";
                if (iColumnsdimsCount > 0)
                {
                    if (i < iColumnsdimsCount)
                    {
                        sSumDivisor = sSumDivisor + ((string)m_alSubTotalsSum[i]) + ", ";
                    }
                    else
                    {
                        sSumRest = sSumRest + ((string)m_alSubTotalsSum[i]) + ", ";
                    }
                }
            }
            // remove last 2 chars ", "
            sSumDefinition = sSumDefinition.Remove(sSumDefinition.Length - 2, 2);

            if (iColumnsdimsCount > 0)
            {
                sSumDivisor = sSumDivisor.Remove(sSumDivisor.Length - 2, 2);
                sSumRest = sSumRest.Remove(sSumRest.Length - 2, 2);

                // Index of expected values: with a column sum C and a row sum R the cell is
                // divided by "( C) * ( R) /(C, R)", that is column total times row total over
                // grand total.
                sFormula = "( " + sSumDivisor + ") * ( " + sSumRest + ") /(" + sSumDefinition + ")";
            }
            else
            {
                sFormula = sSumDefinition;
            }

            m_sPresentation.Append(sFormula + "), 1001)' , format_string='0.00%',calculation_pass_number=1002, SOLVE_ORDER=1002 ");
        }

        /// <summary>
        /// For each list on the axis, defines a member "&lt;hierarchy&gt;.[SubTotalSum_]" that sums
        /// the list's set, wrapped in VisualTotals when that presentation option is on. The member
        /// is hidden on AdomdClient and its name is recorded for the scaled-values formula.
        /// </summary>
        protected void GenerateSumSubTotals(Axis axis)
        {
            string sMembers = "";
            foreach (DrilledList drilledList in axis.DrilledLists)
            {
                this.TransformList(drilledList);
                string sMemberName = drilledList.ServerList.HierarchyUName + ".[SubTotalSum_]";
                sMembers = sMembers + "Member " + sMemberName + " as   ' Sum(";
                if (this.m_view.ViewDefinition.Presentation.VisualTotals)
                {
                    sMembers = sMembers + " {VisualTotals( ";
                }
                sMembers = sMembers + this.m_listTrafo.Set;
                if (this.m_view.ViewDefinition.Presentation.VisualTotals)
                {
                    sMembers = sMembers + " )} ";
                }
                sMembers = sMembers + ")'";
                if (this.m_dataBase.Descriptor.Provider == ProviderType.AdomdClient)
                {
                    sMembers = sMembers + ",visible=0";
                }
                sMembers = sMembers + " ";
                this.m_alSubTotalsSum.Add(sMemberName);
            }
            this.m_sSumSubTotals.Append(sMembers);
        }

        /// <summary>
        /// Merges the list's dimension properties into the list for axis index 0 or 1. With
        /// aggregations on, it also adds member type, weight or rollup properties depending on
        /// provider and server version.
        /// </summary>
        protected void AddDimensionProperties(DrilledList dl, int axisIndex)
        {
            ArrayList dimProp = null;
            if (axisIndex == 0)
            {
                dimProp = this.m_alDimPropColumns;
            }
            else if (axisIndex == 1)
            {
                dimProp = this.m_alDimPropRows;
            }

            // add listwise
            if (this.m_listTrafo.DimensionProperties.Length > 0)
            {
                char[] charssplit = ",".ToCharArray();
                string[] splitProps = this.m_listTrafo.DimensionProperties.Split(charssplit);
                foreach (string s in splitProps)
                {
                    string st = s.Trim();
                    // Duplicates are skipped by exact, case-sensitive match. Entries containing
                    // Children_Cardinality, Parent_Level or Member_Type are dropped in any case.
                    if (!dimProp.Contains(st))
                    {
                        if ((st.IndexOf("Children_Cardinality", StringComparison.CurrentCultureIgnoreCase) < 0) &&
                           (st.IndexOf("Parent_Level", StringComparison.CurrentCultureIgnoreCase) < 0) &&
                           (st.IndexOf("Member_Type", StringComparison.CurrentCultureIgnoreCase) < 0)
                           )
                        {
                            dimProp.Add(st);
                        }
                    }                    
                }
            }

            // add MEMBER_TYPE and MEMBER_WEIGHT for {with aggregations}
            if (this._withAggregations)
            {
                // MEMBER_TYPE is added by the code itself when aggregations are requested, even
                // though the list-supplied variants are filtered out above.
                if (!dimProp.Contains("MEMBER_TYPE"))
                {
                    dimProp.Add("MEMBER_TYPE");
                }
                if (this.m_dataBase.Descriptor.Provider == ProviderType.Adomd)
                {
                    if (!dimProp.Contains("MEMBER_WEIGHT"))
                    {
                        dimProp.Add("MEMBER_WEIGHT");
                    }
                }
                else if (this.m_dataBase.Descriptor.Provider == ProviderType.AdomdClient )
                {
                    if (this.m_dataBase.Descriptor.IsAS2000)
                    {
                        if (!dimProp.Contains("EXPRESSION"))
                        {
                            dimProp.Add("EXPRESSION");
                        }
                    }
                    else if (this.m_dataBase.Descriptor.IsCompatible(ServerVersion.SQLServer2005))
                    {
                        if (!dimProp.Contains("CUSTOM_ROLLUP"))
                        {
                            dimProp.Add("CUSTOM_ROLLUP");
                        }
                    }
                }

                // Microsoft AS 2000 RTM Bug work around
                // temporary - we have to add the CUSTOM_ROLLUP_PROPERTIES if the first level has an unary operator
                // see KB-Doc 923777

                IDimension dim = null;
                IHierarchy hier = null;
                try
                {
                    if( m_dataBase.Descriptor.Provider == ProviderType.AdomdClient ||
                        m_dataBase.Descriptor.Provider == ProviderType.Olap )
                    {
                        IDimensions dims = null;
                        // The list's dimension is searched in the measure dimensions first and
                        // then in the regular dimensions, comparing unique names without regard to
                        // case.
                        dims = m_dataBase.Cubes[m_listTrafo.CubeName].MeasureDimensions;
                        foreach( IDimension idim in dims )
                        {
                            if( string.Compare( idim.UniqueName, dl.ServerList.DimensionUName.Value, true) == 0 )
                            {
                                dim = idim;
                                break;
                            }                        
                        }
                        if( dim == null )
                        {
                            dims = m_dataBase.Cubes[m_listTrafo.CubeName].Dimensions;
                            foreach( IDimension idim in dims )
                            {
                                if( string.Compare( idim.UniqueName, dl.ServerList.DimensionUName.Value, true ) == 0 )
                                {
                                    dim = idim;
                                    break;
                                }                        
                            }
                        }
                        if( dim != null )
                        {
                            foreach (IHierarchy	ihier in	dim.Hierarchies	)
                            {
                                if (string.Compare (ihier.UniqueName, dl.ServerList.HierarchyUName.Value, true) == 0)
                                {
                                    hier = ihier;
                                    break;
                                }
                            }
                        }

                        if( hier != null )
                        {
                            string sCustomRollUp = string.Empty;

                            if (m_dataBase.Descriptor.Provider == ProviderType.AdomdClient)
                            {
                                // On AdomdClient, any level with a unary operator adds
                                // "<hierarchy>.[UNARY_OPERATOR]" once.
                                foreach( ILevel ilev in hier.Levels )
                                {
                                    if (ilev.HasUnaryOperator)
                                    {
                                        sCustomRollUp = dl.ServerList.HierarchyUName.Value + ".[UNARY_OPERATOR]";
                                        break;
                                    }
                                }
                            }
                            else if (m_dataBase.Descriptor.Provider == ProviderType.Olap && dim.DimensionType == DimensionType.Measure)
                            {
                                sCustomRollUp = dl.ServerList.HierarchyUName.Value + ".[EXPRESSION]";
                            }

                            if (sCustomRollUp != string.Empty)
                            {
                                if (!dimProp.Contains(sCustomRollUp))
                                {
                                    dimProp.Add(sCustomRollUp);
                                }
                            }
                        }
                    }
                }
                catch (Exception)
                {
                    // ignore results of extended properties. We don't need them if this errors occurs.
                }
            }
        }

        /// <summary>
        /// Joins the axis's property names with ", ", for example "MEMBER_TYPE,
        /// [Product].[UNARY_OPERATOR]". An empty list yields an empty string.
        /// </summary>
        protected string GetDimensionPropertiesDefinition(int index)
        {
            StringBuilder sDimProp = new StringBuilder();
            ArrayList dimProp = null;
            if (index == 0)
            {
                dimProp = this.m_alDimPropColumns;
            }
            else if (index == 1)
            {
                dimProp = this.m_alDimPropRows;
            }
            foreach (string s in dimProp)
            {
                sDimProp.Append(s + ", ");
            }
            if (sDimProp.Length > 2)
            {
                sDimProp = sDimProp.Remove(sDimProp.Length - 2, 2);
            }

            return sDimProp.ToString();
        }

        

        /// <summary>
        /// Creates hidden calculated members for each subtotal function the list enables, together
        /// with a formatting cell calculation for each. With generateSet true it makes the list's
        /// NamedSetName a new "_Complete" set that unions the list with those members. With
        /// generateSet false it returns the members as a "{...}" set. It returns null when no
        /// function is active.
        /// </summary>
        protected string GenerateSubTotalsFunctions(DrilledList dl, bool zeroSuppression, bool emptySuppression, string otherAxisSet, bool generateSet)
        {
            string returnSet = null;
            StringBuilder subTotalMeasureSet = new StringBuilder();
            if (dl.SubTotals.Enable)
            {
                TransformList(dl);
                if (dl.SubTotals.Avg)
                {
                    m_fForceFormatStringUsage = true;
                    string declaration = GenerateSubTotalFunctionDeclaration(dl.ServerList.HierarchyUName, m_listTrafo.Set, "Avg");

                    m_sNamedSets.Add(GenerateSubTotalFormattingDeclaration(declaration, "Avg"));

                    subTotalMeasureSet.Append(declaration + ", ");
                }
                if (dl.SubTotals.Count)
                {
                    m_fForceFormatStringUsage = true;
                    // Count counts only members that are not suppressed. When both suppressions
                    // are on, the zero filter below replaces the empty filter.
                    string sSetForFilter = m_listTrafo.Set;

                    if (emptySuppression)
                    {
                        if (otherAxisSet == null)
                        {
                            sSetForFilter = "Filter(" + m_listTrafo.Set + ",0 = IsEmpty(Dimensions(0).CurrentMember))";
                        }
                        else
                        {
                            // Example with other axis set [____Columns]: "Filter(<set>,0 =
                            // IsEmpty(Sum([____Columns],Dimensions(0).CurrentMember)))".
                            sSetForFilter = "Filter(" + m_listTrafo.Set + ",0 = IsEmpty(Sum(" + otherAxisSet + ",Dimensions(0).CurrentMember)))";
                        }
                    }

                    if (zeroSuppression)
                    {
                        if (otherAxisSet == null)
                        {
                            sSetForFilter = "Filter(" + m_listTrafo.Set + ",(Dimensions(0).CurrentMember) <> 0)";
                        }
                        else
                        {
                            sSetForFilter = "Filter(" + m_listTrafo.Set + ",Sum(" + otherAxisSet + ",Dimensions(0).CurrentMember) <> 0)";
                        }
                    }
                    string declaration = GenerateSubTotalFunctionDeclaration(dl.ServerList.HierarchyUName, sSetForFilter, "Count");

                    m_sNamedSets.Add(GenerateSubTotalFormattingDeclaration(declaration, "Count"));
                    subTotalMeasureSet.Append(declaration + ", ");
                }
                if (dl.SubTotals.Max)
                {
                    m_fForceFormatStringUsage = true;
                    string declaration = GenerateSubTotalFunctionDeclaration(dl.ServerList.HierarchyUName, m_listTrafo.Set, "Max");

                    m_sNamedSets.Add(GenerateSubTotalFormattingDeclaration(declaration, "Max"));
                    subTotalMeasureSet.Append(declaration + ", ");
                }
                if (dl.SubTotals.Min)
                {
                    m_fForceFormatStringUsage = true;
                    string declaration = GenerateSubTotalFunctionDeclaration(dl.ServerList.HierarchyUName, m_listTrafo.Set, "Min");

                    m_sNamedSets.Add(GenerateSubTotalFormattingDeclaration(declaration, "Min"));
                    subTotalMeasureSet.Append(declaration + ", ");
                }
                if (dl.SubTotals.Stddev)
                {
                    m_fForceFormatStringUsage = true;
                    string declaration = GenerateSubTotalFunctionDeclaration(dl.ServerList.HierarchyUName, m_listTrafo.Set, "Stddev");

                    m_sNamedSets.Add(GenerateSubTotalFormattingDeclaration(declaration, "Stddev"));
                    subTotalMeasureSet.Append(declaration + ", ");
                }
                if (dl.SubTotals.Sum)
                {
                    m_fForceFormatStringUsage = true;
                    string declaration = GenerateSubTotalFunctionDeclaration(dl.ServerList.HierarchyUName, m_listTrafo.Set, "Sum");

                    m_sNamedSets.Add(GenerateSubTotalFormattingDeclaration(declaration, "Sum"));
                    subTotalMeasureSet.Append(declaration + ", ");
                }
                if (dl.SubTotals.Variance)
                {
                    m_fForceFormatStringUsage = true;
                    string declaration = GenerateSubTotalFunctionDeclaration(dl.ServerList.HierarchyUName, m_listTrafo.Set, "Variance");

                    m_sNamedSets.Add(GenerateSubTotalFormattingDeclaration(declaration, "Variance"));

                    subTotalMeasureSet.Append(declaration + ", ");
                }
            }

            if (subTotalMeasureSet.Length > 0)
            {
                // Drops the trailing ", " left by the last function.
                subTotalMeasureSet = subTotalMeasureSet.Remove(subTotalMeasureSet.Length - 2, 2);

                if (generateSet)
                {
                    string setName = m_listTrafo.Set;
                    // Inserts "_Complete" before the final character, so "[X_Set]" becomes
                    // "[X_Set_Complete]".
                    dl.NamedSetName = setName.Insert(setName.Length - 1, "_Complete");

                    m_sNamedSets.Add("  SET " + dl.NamedSetName + " as ' Union(" + m_listTrafo.Set + ", {" + subTotalMeasureSet + "})' ");
                }
                else
                {
                    // NamedSetName is left as the caller set it, and the caller unions the list
                    // with this returned set.
                    returnSet = "{" + subTotalMeasureSet.ToString() + "}";
                }
            }
            else    // no need to add completed subtotals to the set
            {
                dl.NamedSetName = m_listTrafo.Set;
            }

            return returnSet;
        }

        /// <summary>
        /// Adds the hidden MEMBER definition to m_sNamedSets and returns its name, for example
        /// "[Product].[*Sum]". Because the member is added here first, it always precedes its
        /// formatting calculation in the WITH clause.
        /// </summary>
        protected string GenerateSubTotalFunctionDeclaration(string hierUName, string setName, string function)
        {
            string member_name = hierUName + ".[*" + function + "]";

            m_sNamedSets.Add("MEMBER " + member_name + " as ' " + function + "( {" + setName + " })', visible =0 ");

            return member_name;
        }

        /// <summary>
        /// Colours only the cells of the given subtotal member with the subtotal colours. The
        /// counter keeps names unique, for example [____FormattingSum_3].
        /// </summary>
        protected string GenerateSubTotalFormattingDeclaration(string setName, string function)
        {
            m_isubTotalFunctionCounter++;
            return "CELL CALCULATION [____Formatting" + function + "_" + m_isubTotalFunctionCounter.ToString() + "] for '({" + setName + "})' as" +
                " ' CalculationPassValue(Dimensions(0).CurrentMember, 1002)', back_color = '" + GenerateColor(m_view.ViewDefinition.Presentation.BColorSubTotals) +
                "', fore_color='" + GenerateColor(m_view.ViewDefinition.Presentation.FColorSubTotals) + "', Calculation_Pass_Number=1005, SOLVE_ORDER=1005 ";
        }

        /// <summary>
        /// Runs the transformer on the list with default calculation parameters. Only the
        /// transformer's properties carry the result, and the next call overwrites them.
        /// </summary>
        protected void TransformList(DrilledList drilledList)
        {
            ServerListModel servList = drilledList.ServerList;

            CalculationParameters calcParam = new CalculationParameters();

            m_listTrafo.Transform(servList, calcParam, m_dataBase.Descriptor);
        }

        /// <summary>
        /// True only when subtotals are enabled and at least one of the seven functions is
        /// selected.
        /// </summary>
        protected bool HasDrilledListSubtotals(DrilledList dl)
        {
            bool retVal = false;
            if (dl.SubTotals.Avg)
                retVal = true;
            if (dl.SubTotals.Count)
                retVal = true;
            if (dl.SubTotals.Max)
                retVal = true;
            if (dl.SubTotals.Min)
                retVal = true;
            if (dl.SubTotals.Stddev)
                retVal = true;
            if (dl.SubTotals.Sum)
                retVal = true;
            if (dl.SubTotals.Variance)
                retVal = true;

            return (retVal && (dl.SubTotals.Enable));
        }

        /// <summary>
        /// Defines four hidden members on the slicer hierarchy that return the name, unique name,
        /// parent unique name and level ordinal of hierName's current member. Their names are
        /// appended to m_sColumnsForRSI. Index 3 gives member names such as "[__NAME_3__]".
        /// </summary>
        protected string GenerateAdditionalCalculatedMembersForRSISingleHierarchy(
            string hierName, 
            string slicerHierName,
            int index)
        {

            StringBuilder sBuild = new StringBuilder();

            string sRest = "',solve_order=1,visible=0 ";
            string sIndex = index.ToString();
              
            // name
            sBuild.Append( "member " + slicerHierName +".[__NAME_"+sIndex+"__] as '" + 
                            hierName + ".Currentmember.Name" + sRest );

            // uname
             sBuild.Append("member "+ slicerHierName +".[__UNIQUE_NAME_"+sIndex+"__] as '" +
                            hierName + ".Currentmember.UniqueName" + sRest ); 

            // parent uname
            sBuild.Append("member "+ slicerHierName +".[__PARENT_UNIQUE_NAME_"+sIndex+"__] as '"+
                            hierName + ".Currentmember.Parent.UniqueName" + sRest );

            // level number
            sBuild.Append("member "+ slicerHierName +".[__LEVEL_NUMBER_"+sIndex+"__] as '"+
                            hierName + ".Currentmember.Level.Ordinal" + sRest );

            this.m_sColumnsForRSI += " ,"+
                                slicerHierName +".[__NAME_"+sIndex+"__] , "+ 
				                slicerHierName +".[__UNIQUE_NAME_"+sIndex+"__] ," +
                                slicerHierName +".[__PARENT_UNIQUE_NAME_"+sIndex+"__] ,"+
				                slicerHierName +".[__LEVEL_NUMBER_"+sIndex+"__] ";

            return sBuild.ToString();
        }

        /// <summary>
        /// Tests a member unique name by selecting it on rows of the named cube. Any exception
        /// counts as invalid and is logged; a returned data set counts as valid and is closed.
        /// </summary>
        protected bool CheckMemberUniqueNameValidity(string memberUN, string cubeName, IOlapDatabase db)
        {
            bool retVal = false;

            // query requires cube to be quoted!
            string sqlCommand = "SELECT {"+ memberUN +"} on rows, {} on columns from [" + cubeName + "] ";

            IDataSet testSet = null;

            try
            {
                testSet = db.ExecuteDataSet(sqlCommand);
            }
            catch (Exception ex)
            {
                AlnoLix.Tools.Log.LOG.WriteInfo(500020, "IViewExecutor: Member name {0} is not valid and has been removed from view definition; \n {1}", memberUN, ex.ToString() );
            }

            if (testSet != null)
            {
                retVal = true;
            }

            if (testSet != null)
            {
                testSet.Close();
            }

            return retVal;
        }

        /// <summary>
        /// Reads per-user and machine-wide settings under
        /// "&lt;RegistryRoot&gt;&lt;ShortVersion&gt;\axlc\General". It resets the defaults first,
        /// so missing keys, values or failed conversions leave fact-table suppression off and the
        /// aggregation method "Aggregate".
        /// </summary>
        internal void ReadRegistrySettings()
        {
            StringBuilder strBuild = new StringBuilder(m_root.ApplicationInfo.RegistryRoot + m_root.ApplicationInfo.ShortVersion);
            strBuild.Append(@"\axlc\General");
            RegistryKey key_HKCU = Registry.CurrentUser.OpenSubKey(strBuild.ToString());
            RegistryKey key_HKLM = Registry.LocalMachine.OpenSubKey(strBuild.ToString());
            // for Adomd it's optional
            this._bNullSuppresionBasedOnFactTable = false;
            this._sAggregationMethod = "Aggregate";

            if (key_HKCU != null)
            {
                object oTemp;
                oTemp = key_HKCU.GetValue("NullSuppresionBasedOnFactTable");
                if (oTemp != null)
                {
                    try
                    {
                        // The fact-table setting is ignored for Dundas and Rlap. Convert.ToBoolean
                        // accepts a DWORD such as 1 or a string such as "True". Other strings
                        // throw and are ignored.
                        if((this.m_dataBase.Descriptor.Provider != ProviderType.Dundas) && (this.m_dataBase.Descriptor.Provider != ProviderType.Rlap) )
                        {
                            this._bNullSuppresionBasedOnFactTable = Convert.ToBoolean(oTemp);
                        }
                    }
                    catch (Exception) { }
                }
                
                // The machine-wide AggregationMethod is only read inside this block, so it has no
                // effect when the per-user key is missing.
                oTemp = (key_HKLM != null) ? key_HKLM.GetValue("AggregationMethod") : null;
                if (oTemp != null)
                {
                    try
                    {
                        string sAggregationMethod = oTemp.ToString();
                        // Only "Sum" or "Aggregate" are accepted, compared without case. The value
                        // is kept as written, so "sum" stays "sum" in the generated MDX.
                        if (string.Compare( sAggregationMethod, "Sum", true) == 0 || string.Compare( sAggregationMethod, "Aggregate", true ) == 0)
                        {
                            this._sAggregationMethod = sAggregationMethod;
                        }
                    }
                    catch (Exception) { }
                }
            }
        }
    }
}

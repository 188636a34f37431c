/*
 * Turns a dataspace's dimensions into an MDX cell expression for the list's hierarchy. The text
 * goes to Result, and for Any or All aggregation every member combination also goes to
 * MultipleResult. Transform first checks whether any dimension gives more than one member. If one
 * does, dimensions become braced sets crossjoined inside the aggregation function, or, for Any and
 * All, a cartesian product of single-member tuples. Single members and CurrentMember references
 * are gathered apart and appended after the sets. Each member written is recorded in
 * MembersInDataspace, and a formula-typed value sets UsesFormula on the ListTransformer passed in.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Torvodex.List.Executor.ListObjectModel;
using ValueType = Torvodex.List.Executor.ListObjectModel.ValueType;

namespace Torvodex.List.Executor.ListToMdx
{
    internal class DataSpaceTransformer
    {
        /// <summary>
        /// Final expression; an empty string when nothing was built or when the build gave only
        /// "()".
        /// </summary>
        private string m_strMdx;
        /// <summary>
        /// Set only on the Any/All path and never cleared by Transform, so after another kind of
        /// call it still holds the earlier combinations, or null.
        /// </summary>
        private List<string> m_arMdx;
        /// <summary>
        /// True when the check pass found a multi-valued dimension, even when Any/All then switches
        /// to combination output.
        /// </summary>
        private bool m_multipleMembersUsed;
        /// <summary>
        /// Recreated on each Transform call; lists the member strings and CurrentMember references
        /// in the order they were written.
        /// </summary>
        private List<string> m_MembersInDataspace;

        public string Result
        {
            get { return m_strMdx; }
        }

        /// <summary>
        /// If the aggregation function of the dataspace is Any or All then several dataspaces are returned.
        /// </summary>
        public List<string> MultipleResult
        {
            get {
                return m_arMdx;
            }
        }

        public bool MultipleMembersUsed
        {
            get { return m_multipleMembersUsed; }
        }

        public List<string> MembersInDataspace
        {
            get { return m_MembersInDataspace; }
        }

        /// <summary>
        /// hasCellNote wraps the expression in HasNote instead of prefixing the aggregation
        /// function; addCurrentMember appends the list hierarchy's CurrentMember to the tuple, or
        /// to every combination.
        /// </summary>
        public void Transform(ListTransformer listTransformer, Dataspace dataSpace, bool hasCellNote, bool addCurrentMember)
        {
            var mdx = new StringBuilder(4096);
            this.m_multipleMembersUsed = false;
            m_MembersInDataspace = new List<string>();

            IEnumerable<Dimension> dimensions;
            if (dataSpace == null || dataSpace.Dimensions == null)
            {
                dimensions = null;
            }
            else if (listTransformer.DbDescriptor.IsSAP)
            {
                // On SAP, dimensions without members are dropped, so they give no CurrentMember
                // reference below.
                dimensions = dataSpace.Dimensions.Where(x => x.Members != null && x.Members.Count > 0);
            }
            else
            {
                dimensions = dataSpace.Dimensions;
            }

            if (dimensions == null || dimensions.Count() == 0)
            {
                // With no dimensions the result is "(H.CurrentMember)" for the list hierarchy H,
                // or an empty string.
                if (addCurrentMember)
                {
                    mdx.Append("(");
                    mdx.Append(listTransformer.OlapList.HierarchyUName);
                    mdx.Append(".CurrentMember)");
                    m_MembersInDataspace.Add(listTransformer.OlapList.HierarchyUName + ".CurrentMember)"); // if axis member changed, list dataspace parameter members also
                }
            }
            else
            {
                // The check stops at the first dimension that has several members, or a Set entry
                // whose first member is non-empty, or, for Element entries or missing members, any
                // ranges.
                var multipleMembersUsedInternal = false;
                foreach (var dim in dimensions)
                {
                    if (dim.Members != null && dim.Members.Count > 1)
                    {
                        multipleMembersUsedInternal = true;
                        break;
                    }
                    else if (dim.Members != null && dim.EntryType != DimensionEntryType.Element)
                    {
                        if (dim.Members[0].Value.Length != 0 && dim.EntryType == DimensionEntryType.Set)
                        {
                            multipleMembersUsedInternal = true;
                            break;
                        }
                    }
                    else if (dim.Ranges != null && dim.Ranges.Count > 0)
                    {
                        multipleMembersUsedInternal = true;
                        break;
                    }
                }
                this.m_multipleMembersUsed = multipleMembersUsedInternal;

                List<List<string>> sumMembers = null;
                var combineMembers = false;
                if (multipleMembersUsedInternal)
                {
                    // Any and All are not written as functions: the multi-valued path is turned
                    // off and each combination becomes its own tuple.
                    if (dataSpace.AggregationFunction == AggregationFunction.Any || dataSpace.AggregationFunction == AggregationFunction.All)
                    {
                        multipleMembersUsedInternal = false;
                        combineMembers = true;
                        sumMembers = new List<List<string>>();
                    }
                    else if (hasCellNote == false)
                    {
                        // Other functions open the call, so "Sum" plus the "(" below gives
                        // "Sum(("; with a cell note the prefix is left out.
                        mdx.Append(dataSpace.AggregationFunction.ToString());
                    }
                }

                // Combination rows get their own opening parentheses later, so the shared opening
                // is written only here.
                if (combineMembers == false)
                {
                    if (hasCellNote == true) mdx.Append("HasNote(");
                    mdx.Append("(");
                }

                // normalMembers holds single members and CurrentMember references written after
                // the sets; setCount indexes sumMembers; memberCount counts open Crossjoin calls;
                // tmpValue holds the last finished set until the next one arrives or the loop
                // ends.
                var normalMembers = new List<string>(); ;
                int setCount = 0;
                int memberCount = 0;
                var tmpValue = "";

                foreach (var dim in dimensions)
                {
                    // cmOk stays true while no non-empty member has been taken, and the dimension
                    // then falls back to its CurrentMember.
                    bool cmOk = true;
                    var sb = new StringBuilder(4096);
                    if (multipleMembersUsedInternal)
                    {
                        sb.Append("{");
                    }
                    if (combineMembers)
                    {
                        // Each dimension gets a list at index setCount, removed again if the
                        // dimension is skipped.
                        sumMembers.Add(new List<string>());
                    }
                    bool ok = false;

                    if (dim.Members != null)
                    {
                        // Outside Any/All a lone non-Set member is a plain tuple part; if its
                        // value is empty the dimension is left out altogether.
                        if (!combineMembers && dim.Members.Count == 1 && dim.EntryType != DimensionEntryType.Set)
                        {
                            if (dim.Members[0].Value.Length > 0)
                            {
                                normalMembers.Add(dim.Members[0]);
                            }
                            continue;
                        }

                        bool isFirst = false;
                        foreach (var val in dim.Members)
                        {
                            if (val != null && val.Value != null)
                            {
                                if (val.Value.Length > 0)
                                {
                                    if (combineMembers)
                                    {
                                        sumMembers[setCount].Add(val.Value);
                                    }
                                    else
                                    {
                                        // isFirst turns true after the first member, so commas go
                                        // only between members: {a1, a2}.
                                        if (isFirst)
                                        {
                                            sb.Append(", ");
                                        }
                                        else
                                        {
                                            isFirst = true;
                                        }
                                        sb.Append(val);
                                        m_MembersInDataspace.Add(val); // needed for qdims list objects
                                    }
                                    cmOk = false;

                                    if (val.Type == ValueType.Formula)
                                    {
                                        listTransformer.UsesFormula = true;
                                    }
                                }
                                else
                                {
                                    // An empty member value ends this dimension; ok then skips it
                                    // and drops what sb holds, though those members stay in
                                    // MembersInDataspace.
                                    ok = true;
                                    break;
                                }
                            }
                        }
                    }
                    if (ok == false)
                    {
                        // With no member taken, the hierarchy's CurrentMember stands in, as a
                        // combination entry under Any/All or a plain tuple part otherwise.
                        if (cmOk)
                        {
                            if (dim.HierarchyUName.Type == ValueType.Formula)
                            {
                                listTransformer.UsesFormula = true;
                            }
                            if (combineMembers)
                            {
                                sumMembers[setCount].Add(dim.HierarchyUName.Value + ".CurrentMember");
                            }
                            else
                            {
                                normalMembers.Add(dim.HierarchyUName + ".CurrentMember");
                                continue;
                            }
                        }
                        if (multipleMembersUsedInternal)
                        {
                            sb.Append("}");
                        }
                        if (combineMembers == false)
                        {
                            // The previous set is written now; in the multi-valued case each write
                            // opens a Crossjoin counted in memberCount, so sets A, B, C give
                            // Crossjoin({A}, Crossjoin({B}, {C})).
                            if (tmpValue.Length > 0)
                            {
                                if (multipleMembersUsedInternal == true)
                                {
                                    mdx.Append("Crossjoin(");
                                    ++memberCount;
                                }
                                mdx.Append(tmpValue);
                                mdx.Append(", ");
                            }
                            tmpValue = sb.ToString();
                        }
                        else
                        {
                            // Advances only for kept dimensions, so setCount is always the next
                            // free list index.
                            ++setCount;
                        }
                    }
                    else if (combineMembers)
                    {
                        // An empty member leaves the dimension out, as it does in a tuple.
                        sumMembers.RemoveAt(setCount);
                    }
                }
                if (combineMembers)
                {
                    #region SAP BW ei salli näin monimutkaisia lausekkeita loogisissa operaatioissa, sama tehdään MivitoLib-funktioilla
                    var allMembersCombinations = new List<StringBuilder>();

                    // compute product of all member lists for summary rows
                    var indexes = new int[sumMembers.Count];
                    // The indexes work as an odometer over sumMembers, one position per kept
                    // dimension, all starting at 0.
                    int i = sumMembers.Count;
                    while (--i >= 0)
                    {
                        indexes[i] = 0;
                    }
                    // Lists before firstNotSingle never change; if no list has several members,
                    // the loop makes exactly one row.
                    int firstNotSingle;
                    for (firstNotSingle = 0; firstNotSingle < sumMembers.Count; firstNotSingle++)
                        if (sumMembers[firstNotSingle].Count > 1)
                            break;
                    // do rows of result
                    do
                    {
                        // Each row is a tuple of the current pick from every list, such as
                        // (x,a1,b1).
                        var comb = new StringBuilder(4096);
                        if (hasCellNote) comb.Append("HasNote");
                        comb.Append("(");
                        for (i = 0; i < sumMembers.Count; ++i)
                        {
                            if (i > 0)
                            {
                                comb.Append(",");
                            }
                            comb.Append(sumMembers[i][indexes[i]]);
                            m_MembersInDataspace.Add(sumMembers[i][indexes[i]]);
                        }

                        // order with current row changes: 1 2 3  become  1 2 4...  then  1 2 5...  and at last  1 3 3...
                        // 1st roll right until last integers until either last array index Length - 1 or until a multivalued array
                        if (firstNotSingle < sumMembers.Count)
                        {
                            // With lists [x], [a1,a2], [b1,b2], firstNotSingle is 1 and the rows
                            // come out as (x,a1,b1), (x,a2,b1), (x,a1,b2), (x,a2,b2).
                            ++indexes[firstNotSingle];
                        }
                        if (firstNotSingle >= sumMembers.Count || indexes[firstNotSingle] >= sumMembers[firstNotSingle].Count)
                        {
                            // On overflow the next multi-valued list that can still advance is
                            // stepped; if none can, firstNotSingle is set past the end, which ends
                            // the do loop after this row.
                            for (i = firstNotSingle + 1; i < sumMembers.Count; ++i)
                            {
                                if (sumMembers[i].Count > 1)
                                {
                                    ++indexes[i];
                                    if (indexes[i] < sumMembers[i].Count)
                                    {
                                        break;
                                    }
                                }
                            }
                            //  2nd roll all smaller indexes right to single items if ok
                            if (i >= sumMembers.Count)
                            {
                                // no more combinations
                                firstNotSingle = i;
                            }
                            else
                            {
                                // Every index below the stepped list goes back to 0, restarting
                                // the faster-changing positions.
                                for (int j = 0; j < i; ++j)
                                {
                                    indexes[j] = 0;
                                }
                            }
                        }
                        if (addCurrentMember == false) comb.Append(")");
                        else
                        {
                            // If every dimension was skipped, the row is just (H.CurrentMember),
                            // or "()" without it.
                            if (sumMembers.Count > 0) comb.Append(", ");
                            comb.Append(listTransformer.OlapList.HierarchyUName);
                            comb.Append(".CurrentMember)");
                            m_MembersInDataspace.Add(listTransformer.OlapList.HierarchyUName + ".CurrentMember)"); // if axis member changed, list dataspace parameter members also
                        }
                        allMembersCombinations.Add(comb);
                    } while (firstNotSingle < sumMembers.Count);
                    #endregion Members combination matrix done
                    // Result gets only the last combination; MultipleResult carries them all.
                    m_arMdx = new List<string>();
                    foreach (var comb in allMembersCombinations) m_arMdx.Add(comb.ToString());
                    mdx = allMembersCombinations[allMembersCombinations.Count - 1];
                }
                else
                {
                    // Closes with the last set, one parenthesis per open Crossjoin, then the
                    // single members. For set {a1, a2}, single member b1 and Sum, the text grows
                    // to "Sum(({a1, a2},(b1", and two closing parentheses make "Sum(({a1,
                    // a2},(b1))".
                    mdx.Append(tmpValue);
                    for (; memberCount > 0; --memberCount) mdx.Append(")");
                    if (normalMembers.Count > 0)
                    {
                        if (tmpValue.Length > 0)
                        {
                            mdx.Append(",");
                            // In the multi-valued case the single members get their own
                            // parenthesised group after the sets, closed below only when both
                            // parts exist.
                            if (multipleMembersUsedInternal)
                            {
                                mdx.Append("(");
                            }
                        }
                        mdx.Append(normalMembers[0]);
                        m_MembersInDataspace.Add(normalMembers[0]);
                        for (int i = 1; i < normalMembers.Count; ++i)
                        {
                            mdx.Append(",");
                            mdx.Append(normalMembers[i]);
                            m_MembersInDataspace.Add(normalMembers[i]);
                        }
                    }
                    // The list hierarchy's CurrentMember goes last, with a comma only if something
                    // comes before it.
                    if (addCurrentMember)
                    {
                        if (tmpValue.Length > 0 || normalMembers.Count > 0)
                        {
                            mdx.Append(", ");
                        }
                        mdx.Append(listTransformer.OlapList.HierarchyUName);
                        mdx.Append(".CurrentMember");
                        m_MembersInDataspace.Add(listTransformer.OlapList.HierarchyUName + ".CurrentMember)"); // if axis member changed, list dataspace parameter members also
                    }
                    if (normalMembers.Count > 0 && tmpValue.Length > 0)
                    {
                        if (multipleMembersUsedInternal)
                        {
                            mdx.Append(")");
                        }
                    }
                    // Closes the tuple opened before the loop, and the HasNote call when a cell
                    // note was asked for.
                    mdx.Append(")");
                    if (hasCellNote == true)
                    {
                        mdx.Append(")");
                    }
                }
            }
            m_strMdx = mdx.ToString();
            // A tuple with no content becomes an empty result, so callers can test Result for
            // emptiness.
            if (m_strMdx.CompareTo("()") == 0)
            {
                m_strMdx = "";
            }
        }
    }

}

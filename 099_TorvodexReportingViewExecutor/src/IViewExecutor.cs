/*
 * Declares what a view executor does with a View and an IOlapDatabase: Transform builds the MDX
 * text, Execute runs the query into an IDataSet, and TransformToArray fills an array. Another
 * method strips member unique names the database does not know.
 */
using System.Collections;
using System.Collections.Specialized;
using Torvodex.Reporting.DatabaseObjectModel.Olap;
using Torvodex.Reporting.ViewExecutor.ViewObjectModel;

namespace Torvodex.Reporting.ViewExecutor
{
    /// <summary>Turns an OLAP view into MDX and runs it.</summary>
    public interface IViewExecutor
    {
        string RowAxisDefinition { get; }
        string ColumnAxisDefiniton { get; }
        IDataSet Execute(View view, IOlapDatabase database, bool withAggregations, bool hasCalculationsOnRows, bool hasCalculationsOnColumns);
        string Transform(View view, IOlapDatabase database, bool hasCalculationsOnRows, bool hasCalculationsOnColumns);
        void TransformToArray(View view, IOlapDatabase database, out ArrayList array);
        /// <summary>
        /// The view is changed in place through ref, and the returned collection holds the names
        /// that were removed.
        /// </summary>
        StringCollection GetRidOfInvalidMemberUniqueNamesFromView(ref View view, IOlapDatabase database);
    }
}

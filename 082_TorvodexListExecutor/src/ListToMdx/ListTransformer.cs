using System.Collections.Generic;
using Torvodex.List.Executor.ListObjectModel;
using Torvodex.Reporting.DatabaseInterfaces;

namespace Torvodex.List.Executor.ListToMdx
{
    /// <summary>
    /// Turns a list of an OLAP database into MDX: the database it runs against, the list, and whether
    /// the produced text holds formulas to be evaluated first.
    /// </summary>
    public class ListTransformer
    {
        private readonly DatabaseDescriptor dbDescriptor;
        private readonly ServerListModel olapList;

        public ListTransformer(DatabaseDescriptor dbDescriptor, ServerListModel olapList)
        {
            this.dbDescriptor = dbDescriptor;
            this.olapList = olapList;
        }

        public DatabaseDescriptor DbDescriptor
        {
            get { return dbDescriptor; }
        }

        public ServerListModel OlapList
        {
            get { return olapList; }
        }

        public bool UsesFormula { get; set; }

        /// <summary>
        /// MDX of a list value's dataspace: a tuple, or an aggregate over the chosen sets; for Any/All
        /// one tuple per member combination (all in <paramref name="multipleResult"/>).
        /// </summary>
        public string TransformDataspace(Dataspace dataspace, bool hasCellNote, bool addCurrentMember, out List<string> multipleResult)
        {
            var transformer = new DataSpaceTransformer();
            transformer.Transform(this, dataspace, hasCellNote, addCurrentMember);
            multipleResult = transformer.MultipleResult;
            return transformer.Result;
        }
    }
}

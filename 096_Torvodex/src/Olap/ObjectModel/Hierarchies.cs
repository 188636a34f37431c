/*
 * Adapts a dimension's database hierarchies into Hierarchy wrappers. The two overrides give the
 * OlapObjects base its source items, taken from the dimension's database object, and the way to
 * wrap each one as a Hierarchy bound to that dimension.
 */
using System.Collections.Generic;
using InformOlapDbObjcetModel = Torvodex.Reporting.DatabaseObjectModel.Olap;

namespace Torvodex.Olap.ObjectModel
{
    #region Hierarchies
    internal sealed class Hierarchies :
        OlapObjects<Dimension, IHierarchy, InformOlapDbObjcetModel.IHierarchy>,
        IHierarchies
    {
        #region Constructors
        public Hierarchies(Dimension dimension)
            : base(dimension)
        {
        }
        #endregion

        #region GetInnerCollection
        protected override IEnumerable<InformOlapDbObjcetModel.IHierarchy> GetInnerCollection()
        {
            // The as-cast turns an item that is not an olap hierarchy into a null element rather
            // than skipping it.
            foreach (Torvodex.Reporting.DatabaseObjectModel.IHierarchyBase hierarchy in parent.DbObject.Hierarchies)
                yield return hierarchy as InformOlapDbObjcetModel.IHierarchy;
        }
        #endregion
        #region Wrap
        protected override IHierarchy GetWrapper(Dimension parent, InformOlapDbObjcetModel.IHierarchy inner)
        {
            return new Hierarchy(parent, inner);
        }
        #endregion
        #region IOlapObjects<IHierarchy> Members

        int IOlapObjects<IHierarchy>.Count
        {
            get { return base.Count; }
        }

        #endregion
    }
    #endregion
}

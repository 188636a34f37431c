/*
 * Adapts a cube's database KPIs into Kpi wrappers. GetInnerCollection gives the OlapObjects base
 * every KPI of the cube's database object, and GetWrapper turns each one into a Kpi bound to the
 * cube.
 */
using System.Collections.Generic;
using InformOlapDbObjcetModel = Torvodex.Reporting.DatabaseObjectModel.Olap;

namespace Torvodex.Olap.ObjectModel
{
    #region Kpis
    internal sealed class Kpis:
        OlapObjects<Cube, IKpi, InformOlapDbObjcetModel.IKPI>,
        IKpis
    {
        #region Constructors
        public Kpis(Cube cube)
            : base(cube)
        {
        }
        #endregion

        #region GetInnerCollection
        protected override IEnumerable<InformOlapDbObjcetModel.IKPI> GetInnerCollection()
        {
            // The foreach casts each element to IKPI, so an element of another type throws
            // InvalidCastException during enumeration.
            foreach (InformOlapDbObjcetModel.IKPI kpi in parent.DbObject.KPIs)
                yield return kpi;
        }
        #endregion
        #region Wrap
        protected override IKpi GetWrapper(Cube parent, InformOlapDbObjcetModel.IKPI inner)
        {
            return new Kpi(parent, inner);
        }
        #endregion

        #region IOlapObjects<IKpi> Members
        int IOlapObjects<IKpi>.Count
        {
            get { return base.Count; }
        }
        #endregion
    }
    #endregion
}

/*
 * Implements the list calculation service on top of an OlapSubSystem. List executors come straight
 * from the subsystem, and the names stored in a ServerListModel are resolved to a hierarchy by
 * walking alias, cube, dimension and hierarchy in turn.
 */
namespace Torvodex.Olap.ObjectModel.Services
{
    using AlnoLix.ObjectModel;
    using Torvodex.List.Executor;
    using Torvodex.List;
    using Torvodex.List.Executor.ListObjectModel;

    using IHierarchy = Torvodex.Olap.ObjectModel.IHierarchy;

    internal sealed class OlapSubSystemService : IListCalculationService
    {
        OlapSubSystem parent;

        public OlapSubSystemService(OlapSubSystem _parent)
        {
            this.parent = _parent;
        }

        #region IListCalculationService Members

        public IListExecutor GetListExecutor(ListType type, string parentName)
        {
            return parent.GetListExecutor(type, parentName);
        }

        public IHierarchy GetHierarchy(ServerListModel model)
        {
            // Each step returns null as soon as a name is not found, or when the alias is not an
            // OLAP alias, instead of throwing.
            IOlapDatabaseAlias alias = this.parent.DatabaseAliases[(string)model.Alias] as IOlapDatabaseAlias;
            if (alias == null)
            {
                return null;
            }

            ICube cube = alias.Cubes[(string)model.CubeUName];
            if (cube == null)
            {
                return null;
            }

            // A dimension name that is not among the cube's dimensions is tried again among its
            // measures, so measure hierarchies resolve too.
            IDimension dimension = cube.Dimensions[(string)model.DimensionUName];
            if (dimension == null)
            {
                // Also check the Measures under the Measures
                dimension = cube.Measures[(string)model.DimensionUName];
                if (dimension == null)
                {
                    return null;
                }
            }

            return dimension.Hierarchies[(string)model.HierarchyUName];
        }

        #endregion


    }
}

/*
 * Wraps the database layer's OLAP objects (cubes, dimensions, measure dimensions, hierarchies,
 * named sets, KPIs and hierarchy display folders) in the object-model interfaces, and builds the
 * OLAP metadata tree from them. Each collection derives from OlapObjects: it yields the database
 * items through GetInnerCollection and wraps each one through GetWrapper. Wrapped objects derive
 * from OlapObject and create their sub-collections on first access. Refresh drops these
 * sub-collections so they are read again. The tree's root lists the connected OLAP aliases with
 * their cubes; a cube lists its dimensions, and a dimension lists one leaf per hierarchy.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Torvodex.Reporting.DatabaseObjectModel;
using DbOlap = Torvodex.Reporting.DatabaseObjectModel.Olap;

namespace Torvodex.Olap.ObjectModel
{
    /// <summary>The cubes of a connected OLAP alias, read from its database.</summary>
    internal sealed class Cubes : OlapObjects<DatabaseAlias, ICube, DbOlap.ICube>, ICubes
    {
        public Cubes(DatabaseAlias alias)
            : base(alias)
        {
        }

        /// <summary>
        /// Reads the parent alias's Database on each enumeration. When that database is not an OLAP
        /// database or has no cube collection, the alias has no cubes.
        /// </summary>
        protected override IEnumerable<DbOlap.ICube> GetInnerCollection()
        {
            DbOlap.IOlapDatabase database = parent.Database as DbOlap.IOlapDatabase;
            if (database == null || database.Cubes == null)
            {
                yield break;
            }
            // The database collection is enumerated untyped, so each item is cast to the database
            // cube type before it is wrapped.
            foreach (object cube in database.Cubes)
            {
                yield return cube as DbOlap.ICube;
            }
        }

        protected override ICube GetWrapper(DatabaseAlias parent, DbOlap.ICube inner)
        {
            return new Cube(parent, inner);
        }
    }

    /// <summary>The dimensions of a cube (not the measure dimensions).</summary>
    internal class Dimensions : OlapObjects<Cube, IDimension, DbOlap.IDimension>, IDimensions
    {
        public Dimensions(Cube cube)
            : base(cube)
        {
        }

        /// <summary>
        /// This is the one point that Measures and UnassignedDimensions override.
        /// GetInnerCollection therefore serves all three collections, reading the cube's
        /// dimensions, its measure dimensions, or nothing.
        /// </summary>
        protected virtual DbOlap.IDimensions Source
        {
            get { return parent.DbObject.Dimensions; }
        }

        protected override IEnumerable<DbOlap.IDimension> GetInnerCollection()
        {
            // Source is read again inside the foreach. A null source gives an empty collection
            // rather than an error.
            if (Source == null)
            {
                yield break;
            }
            foreach (object dimension in Source)
            {
                yield return dimension as DbOlap.IDimension;
            }
        }

        protected override IDimension GetWrapper(Cube parent, DbOlap.IDimension inner)
        {
            return new Dimension(parent, inner);
        }
    }

    /// <summary>The measure dimensions of a cube.</summary>
    internal sealed class Measures : Dimensions
    {
        public Measures(Cube cube)
            : base(cube)
        {
        }

        protected override DbOlap.IDimensions Source
        {
            get { return parent.DbObject.MeasureDimensions; }
        }
    }

    /// <summary>The dimensions of a cube that has no database object: none.</summary>
    internal sealed class UnassignedDimensions : Dimensions
    {
        public UnassignedDimensions(Cube cube)
            : base(cube)
        {
        }

        protected override DbOlap.IDimensions Source
        {
            get { return null; }
        }
    }

    internal sealed class Dimension : OlapObject<ICube, Cube, DbOlap.IDimension>, IDimension
    {
        /// <summary>
        /// Null until first read, and set back to null by InvalidateSubCollections. Together with
        /// sets, this is the cached state a refresh discards.
        /// </summary>
        private Hierarchies hierarchies;
        private DimensionSets sets;

        public Dimension(Cube cube, DbOlap.IDimension dimension)
            : base(cube, dimension)
        {
        }

        public IHierarchies Hierarchies
        {
            get
            {
                if (hierarchies == null)
                {
                    hierarchies = new Hierarchies(this);
                }
                return hierarchies;
            }
        }

        public ISets Sets
        {
            get
            {
                if (sets == null)
                {
                    sets = new DimensionSets(this);
                }
                return sets;
            }
        }

        /// <summary>Drops the hierarchies and sets read so far; they are read again on next use.</summary>
        internal void InvalidateSubCollections()
        {
            hierarchies = null;
            sets = null;
        }

        /// <summary>
        /// A dimension keeps nothing else read from its database, so refreshing it only means
        /// rebuilding hierarchies and sets on next use.
        /// </summary>
        protected override void DoRefresh()
        {
            InvalidateSubCollections();
        }

        protected override OlapMetaDataMemberBase CreateMetadataProvider()
        {
            // Select is lazy. The hierarchies are only enumerated when a caller walks the node's
            // Children. Reading Hierarchies here also creates that collection if it does not exist
            // yet.
            return new OlapMetaDataNode(UniqueName, DisplayName, Hierarchies.Select(h => (IOlapMetaDataMember)new OlapMetaDataNode(h.UniqueName, h.DisplayName, null)));
        }
    }

    internal sealed class Hierarchy : OlapObject<IDimension, Dimension, DbOlap.IHierarchy>, IHierarchy
    {
        private HierarchySets sets;
        /// <summary>
        /// Created on first use like sets. DoRefresh does not clear it, so the calculations survive
        /// a refresh of the hierarchy.
        /// </summary>
        private SubCalculations calculations;

        public Hierarchy(Dimension dimension, DbOlap.IHierarchy hierarchy)
            : base(dimension, hierarchy)
        {
        }

        public ISets Sets
        {
            get
            {
                if (sets == null)
                {
                    sets = new HierarchySets(this);
                }
                return sets;
            }
        }

        /// <summary>The levels of the hierarchy, as far as its database describes them.</summary>
        public ILevels Levels
        {
            // Returns the database's level collection only where it implements ILevels itself;
            // otherwise the result is null.
            get { return inner.Levels as ILevels; }
        }

        /// <summary>The calculations of the alias that belong to this hierarchy.</summary>
        public ICalculations Calculations
        {
            get
            {
                if (calculations == null)
                {
                    calculations = new SubCalculations(this);
                }
                return calculations;
            }
        }

        /// <summary>The display folder as a path from the root, e.g. "\Dates\Fiscal"; "\" without a folder.</summary>
        public string DisplayFolderName
        {
            // Slashes at either end are trimmed before one leading slash is added. For example,
            // "Dates\Fiscal\" and "\Dates\Fiscal" both give "\Dates\Fiscal". A null or empty
            // folder gives "\".
            get { return @"\" + (inner.DisplayFolder ?? string.Empty).Trim('\\'); }
        }

        /// <summary>The path alias–cube–hierarchy that names the owner of a calculation.</summary>
        internal HierarchyUniquePath HierarchyUniquePath
        {
            get
            {
                // Walks up two steps: the hierarchy's parent is its dimension, and that
                // dimension's parent is the cube. The cube's parent then gives the alias name.
                Cube cube = parent.ParentObject;
                return new HierarchyUniquePath(cube.ParentObject.UniqueName, cube.UniqueName, UniqueName);
            }
        }

        protected override void DoRefresh()
        {
            sets = null;
        }

        protected override OlapMetaDataMemberBase CreateMetadataProvider()
        {
            return new OlapMetaDataNode(UniqueName, DisplayName, null);
        }
    }

    /// <summary>String form "alias-cube-hierarchy".</summary>
    internal struct HierarchyUniquePath
    {
        public string AliasUniqueName;
        public string CubeUniqueName;
        public string HierarchyUniqueName;

        public HierarchyUniquePath(string alias, string cube, string hierarchy)
        {
            AliasUniqueName = alias;
            CubeUniqueName = cube;
            HierarchyUniqueName = hierarchy;
        }

        public override string ToString()
        {
            // For example, alias "A", cube "C" and hierarchy "[Time]" give "A-C-[Time]".
            return string.Format("{0}-{1}-{2}", AliasUniqueName, CubeUniqueName, HierarchyUniqueName);
        }
    }

    /// <summary>A named set of a dimension or a hierarchy.</summary>
    internal sealed class Set : ISet
    {
        /// <summary>
        /// Typed as INamedObject so that both constructors can share one field. Only a Dimension or
        /// a Hierarchy can be passed in.
        /// </summary>
        private readonly INamedObject parent;
        private readonly DbOlap.INamedSet inner;

        public Set(Dimension parent, DbOlap.INamedSet inner)
        {
            this.parent = parent;
            this.inner = inner;
        }

        public Set(Hierarchy parent, DbOlap.INamedSet inner)
        {
            this.parent = parent;
            this.inner = inner;
        }

        public INamedObject Parent
        {
            get { return parent; }
        }

        public string UniqueName
        {
            get { return inner.UniqueName; }
        }

        public string DisplayName
        {
            // The database caption serves as the display name.
            get { return inner.Caption; }
        }

        public string Description
        {
            get { return inner.Description; }
        }
    }

    internal sealed class Kpi : OlapObject<ICube, Cube, DbOlap.IKPI>, IKpi
    {
        public Kpi(Cube cube, DbOlap.IKPI kpi)
            : base(cube, kpi)
        {
        }

        /// <summary>The display folder as a path from the root, as the KPI folders name it ("\" without a folder).</summary>
        public string DisplayFolderName
        {
            // Uses the same path form as Hierarchy.DisplayFolderName, so KPIs and hierarchies in
            // the same folder get equal strings.
            get { return @"\" + (inner.DisplayFolder ?? string.Empty).Trim('\\'); }
        }

        /// <summary>
        /// A KPI caches no sub-collections, so a refresh has nothing to drop.
        /// </summary>
        protected override void DoRefresh()
        {
        }

        protected override OlapMetaDataMemberBase CreateMetadataProvider()
        {
            return new OlapMetaDataNode(UniqueName, DisplayName, null);
        }
    }

    /// <summary>A display folder of the hierarchies of a dimension.</summary>
    internal sealed class HierarchyFolder : IHierarchyFolder
    {
        private readonly Dimension dimension;
        private readonly string path;
        /// <summary>
        /// Created together with the folder and never replaced. This class adds no subfolders to
        /// it.
        /// </summary>
        private readonly HierarchyFolders folders = new HierarchyFolders();
        private FolderHierarchies hierarchies;

        public HierarchyFolder(Dimension dimension, string path)
        {
            this.dimension = dimension;
            this.path = path;
        }

        public Dimension Dimension
        {
            get { return dimension; }
        }

        public string UniqueName
        {
            get { return path; }
        }

        public string DisplayName
        {
            // Takes the text after the last backslash. "\Dates\Fiscal" gives "Fiscal". A path
            // without a backslash gives the whole path, because LastIndexOf returns -1. The root
            // "\" gives an empty string.
            get { return path.Substring(path.LastIndexOf('\\') + 1); }
        }

        public string Description
        {
            get { return null; }
        }

        public IHierarchies Hierarchies
        {
            get
            {
                if (hierarchies == null)
                {
                    hierarchies = new FolderHierarchies(this);
                }
                return hierarchies;
            }
        }

        public IHierarchyFolders Folders
        {
            get { return folders; }
        }
    }

    /// <summary>Gives the OLAP metadata tree (aliases, cubes, dimensions) to the built-in hierarchy.</summary>
    public interface IOlapMetaDataMemberProvider
    {
        IOlapMetaDataMember OlapMetaDataMember { get; }
    }

    /// <summary>A node of the OLAP metadata tree.</summary>
    internal abstract class OlapMetaDataMemberBase : IOlapMetaDataMember
    {
        public abstract string UniqueName { get; }
        public abstract string Caption { get; }
        public abstract IEnumerable<IOlapMetaDataMember> Children { get; }
    }

    /// <summary>A node with fixed names and children.</summary>
    internal sealed class OlapMetaDataNode : OlapMetaDataMemberBase
    {
        private readonly string uniqueName;
        private readonly string caption;
        private readonly IEnumerable<IOlapMetaDataMember> children;

        public OlapMetaDataNode(string uniqueName, string caption, IEnumerable<IOlapMetaDataMember> children)
        {
            this.uniqueName = uniqueName;
            this.caption = caption;
            // Leaf nodes pass null. Storing an empty sequence instead means Children is never null
            // for callers that walk the tree.
            this.children = children ?? Enumerable.Empty<IOlapMetaDataMember>();
        }

        public override string UniqueName { get { return uniqueName; } }
        public override string Caption { get { return caption; } }
        public override IEnumerable<IOlapMetaDataMember> Children { get { return children; } }
    }

    /// <summary>A cube in the metadata tree: its dimensions are its children.</summary>
    internal sealed class CubeOlapMetaDataMember : OlapMetaDataMemberBase
    {
        private readonly Cube cube;

        public CubeOlapMetaDataMember(Cube cube)
        {
            this.cube = cube;
        }

        public override string UniqueName { get { return cube.UniqueName; } }
        public override string Caption { get { return cube.DisplayName; } }

        public override IEnumerable<IOlapMetaDataMember> Children
        {
            // Being an iterator, this re-reads the cube's dimensions each time Children is walked;
            // nothing is cached here.
            get
            {
                // The foreach casts each item to Dimension. This holds for collections built by
                // Dimensions.GetWrapper, which always creates Dimension objects.
                foreach (Dimension dimension in cube.Dimensions)
                {
                    yield return dimension.MetadataProvider;
                }
            }
        }
    }

    /// <summary>The root of the metadata tree: the connected OLAP aliases of the project and their cubes.</summary>
    internal sealed class RepositoryOlapMetaDataMember : OlapMetaDataMemberBase
    {
        private readonly OlapSubSystem subSystem;

        public RepositoryOlapMetaDataMember(OlapSubSystem subSystem)
        {
            this.subSystem = subSystem;
        }

        public override string UniqueName { get { return subSystem.Name; } }
        public override string Caption { get { return subSystem.Name; } }

        public override IEnumerable<IOlapMetaDataMember> Children
        {
            get
            {
                foreach (IDatabaseAlias alias in subSystem.DatabaseAliases)
                {
                    IOlapDatabaseAlias olap = alias as IOlapDatabaseAlias;
                    // Skips non-OLAP aliases because they have no cubes. Also skips disconnected
                    // aliases, so the tree never asks a database without a connection for its
                    // cubes.
                    if (olap == null || !alias.Connected)
                    {
                        continue;
                    }
                    // ToList reads the alias's cube providers as soon as its node is produced. The
                    // dimension and hierarchy levels below stay lazy.
                    yield return new OlapMetaDataNode(alias.UniqueName, alias.DisplayName, olap.Cubes.Select(c => (IOlapMetaDataMember)((Cube)c).MetadataProvider).ToList());
                }
            }
        }
    }
}

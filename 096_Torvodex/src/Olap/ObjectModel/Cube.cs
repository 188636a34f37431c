/*
 * Wraps a database cube reached through a DatabaseAlias and exposes it through ICube. The wrapped
 * object (inner, which may be null) supplies the type, timestamps, writability and member checks,
 * and every getter except the member validators has a fallback for when it is absent. Dimensions,
 * measures, KPIs and the KPI folder tree are built on first read and kept in fields. DoRefresh
 * refreshes the dimension and measure collections in place but discards the KPI list and folder
 * tree, so the next read rebuilds them. The folder tree comes from the KPIs' display folder paths,
 * so building RootKpiFolder also reads Kpis.
 */
namespace Torvodex.Olap.ObjectModel
{
    using System;
    using System.Collections.Generic;

    using Torvodex.Reporting.Common;
    using AlnoLix.ObjectModel;
    using AlnoLix.Tools;
    using Torvodex.Reporting.CommonObjectModel;
    using Torvodex.Reporting.DatabaseInterfaces;
    using Torvodex.Reporting.DatabaseObjectModel.Olap;
    using Torvodex.Reporting.OlapObjectModel;

    using DatabaseCubeType = Torvodex.Reporting.DatabaseObjectModel.Olap.CubeType;

    internal sealed class Cube : OlapObject<IDatabaseAlias, DatabaseAlias, Torvodex.Reporting.DatabaseObjectModel.Olap.ICube>, ICube
    {
        /// <summary>
        /// Created on first read of Dimensions and then reused. It stays null until then, which
        /// lets InvalidateSubCollections and DoRefresh skip collections that were never built.
        /// </summary>
        Dimensions dimensions;

        /// <summary>
        /// Stays null while inner is null, because Measures only creates it when a database cube
        /// exists.
        /// </summary>
        Measures measures;

        Kpis kpis;

        /// <summary>
        /// Assigned before CreateKpiFolders runs, because that method attaches top-level folders to
        /// this field directly.
        /// </summary>
        RootKpiFolder rootKpiFolder;

        public Cube(DatabaseAlias alias, Torvodex.Reporting.DatabaseObjectModel.Olap.ICube cube)
            : base(alias, cube)
        {
        }

        public CubeType Type
        {
            get
            {
                if (this.inner == null)
                {
                    return CubeType.Unknown;
                }

                // Database cube kinds map one-to-one onto the public enum; any kind not listed
                // yields Unknown, the same as a missing inner object.
                switch (this.inner.CubeType)
                {
                    case DatabaseCubeType.ALEAVIRTUALCUBE:
                        return CubeType.Virtual;

                    case DatabaseCubeType.DATACUBE:
                        return CubeType.Data;

                    case DatabaseCubeType.ALEACUBEACCESS:
                        return CubeType.AleaCubeAccess;

                    case DatabaseCubeType.ALEADIMENSIONACCESS:
                        return CubeType.AleaDimensionAccess;

                    case DatabaseCubeType.ALEAMULTIDIMENSIONACCESS:
                        return CubeType.AleaMultiDimensionAccess;

                    case DatabaseCubeType.ALEASYSTEM:
                        return CubeType.AleaSystem;

                    default:
                        return CubeType.Unknown;
                }
            }
        }

        public DateTime LastSchemaUpdate
        {
            get
            {
                if (this.inner == null)
                {
                    // DateTime.MinValue is returned for both timestamps when no database cube is
                    // wrapped.
                    return DateTime.MinValue;
                }

                return this.inner.LastSchemaUpdate;
            }
        }

        public DateTime LastDataUpdate
        {
            get
            {
                if (this.inner == null)
                {
                    return DateTime.MinValue;
                }

                return this.inner.LastDataUpdate;
            }
        }

        public ObjectPermissionAccess Permission
        {
            get
            {
                // Starts empty; the only right granted here is Delete, and only when the database
                // object reports Writable.
                ObjectPermissionAccess permissions = ObjectPermissionAccess.None;

                if (this.inner != null && this.inner.IsWritable == CubeWritableState.Writable)
                {
                    permissions |= ObjectPermissionAccess.Delete;
                }

                return permissions;
            }
        }

        public Torvodex.Reporting.OlapObjectModel.ICubeSettings Settings
        {
            get
            {
                // Resolved on every read from the parent alias's OLAP settings, using this cube's
                // unique name as the key; nothing is cached here.
                return this.parent.OlapSettings.CubeSettings.Find(this.UniqueName);
            }
        }

        public IDimensions Dimensions
        {
            get
            {
                if (this.dimensions == null)
                {
                    // Without a database cube, an UnassignedDimensions collection is kept instead.
                    // It is not replaced later, because the field is only filled while it is null.
                    if (this.inner == null)
                    {
                        this.dimensions = new UnassignedDimensions(this);
                    }
                    else
                    {
                        this.dimensions = new Dimensions(this);
                    }
                }
                return this.dimensions;
            }
        }

        public IDimensions Measures
        {
            get
            {
                // Unlike Dimensions there is no fallback collection, so callers get null when no
                // database cube is wrapped.
                if (this.measures == null && this.inner != null)
                {
                    this.measures = new Measures(this);
                }
                return this.measures;
            }
        }

        public IKpis Kpis
        {
            get
            {
                if (this.kpis == null)
                {
                    this.kpis = new Kpis(this);
                }

                return this.kpis;
            }
        }

        public IKpiFolder RootKpiFolder
        {
            get
            {
                if (this.rootKpiFolder == null)
                {
                    // The field is set before CreateKpiFolders runs, because that method reads
                    // this.rootKpiFolder as the parent of top-level folders and would find null
                    // otherwise.
                    this.rootKpiFolder = new RootKpiFolder(this);

                    this.CreateKpiFolders();
                }
                return this.rootKpiFolder;
            }
        }

        public bool ValidateMember(string member)
        {
            return this.inner.ValidateMember(member);
        }

        public bool ValidateMember(string member, string dimension, string hier, IOlapMemberInfo info)
        {
            return this.inner.ValidateMember(member, dimension, hier, info);
        }

        public bool IsMemberUniqueName(string memberUniqueName)
        {
            // Returns false without querying when no database cube is wrapped.
            return this.inner != null && this.inner.IsMemberUniqueName(memberUniqueName);
        }

        public bool GetMemberUNamefromCaption(string memberCaption, out string memberUName, out string hierarchyUName)
        {
            if (this.inner != null)
            {
                return this.inner.GetMemberUNamefromCaption(memberCaption, out memberUName, out hierarchyUName);
            }

            // Out parameters must be assigned on every path, so the no-cube case returns empty
            // names together with false.
            memberUName = string.Empty;
            hierarchyUName = string.Empty;
            return false;
        }

        internal SapVariablesEx SapVariables
        {
            get
            {
                if (this.inner == null)
                {
                    return null;
                }
                // The database object's variables are exposed only when they are a SapVariablesEx;
                // on every read, their Cube back-reference is set to this wrapper.
                var r = this.inner.SapVariables as SapVariablesEx;
                if (r != null)
                {
                    r.Cube = this;
                }

                return r;
            }
        }

        internal void InvalidateSubCollections()
        {
            // Only collections that have already been built are walked, so invalidating never
            // forces creation. Measures are enumerated as Dimension objects too.
            if (this.dimensions != null)
            {
                foreach (Dimension d in this.dimensions)
                {
                    d.InvalidateSubCollections();
                }
            }

            if (this.measures != null)
            {
                foreach (Dimension d in this.measures)
                {
                    d.InvalidateSubCollections();
                }
            }
        }

        protected override void DoRefresh()
        {
            // The collection objects are kept and refreshed in place, so references that callers
            // hold to them stay the same objects.
            if (this.dimensions != null)
            {
                this.dimensions.Refresh();
            }

            if (this.measures != null)
            {
                this.measures.Refresh();
            }

            // re-query kpi list and folders on next request
            this.kpis = null;
            this.rootKpiFolder = null;
        }

        protected override OlapMetaDataMemberBase CreateMetadataProvider()
        {
            return new CubeOlapMetaDataMember(this);
        }

        private void CreateKpiFolders()
        {
            // Collects every distinct folder path together with each of its ancestors, each
            // written with a leading backslash. For example, the display folder "Sales\North" adds
            // "\Sales" and then "\Sales\North".
            var folders = new List<string>();

            // Reading this.Kpis here builds the KPI list if needed; KPIs with an empty or null
            // display folder are skipped.
            foreach (Kpi kpi in this.Kpis)
            {
                string folder = kpi.DbObject.DisplayFolder;
                if (string.IsNullOrEmpty(folder))
                {
                    continue;
                }

                string[] pathElements = folder.Split('\\');
                folder = "";
                for (int i = 0; i < pathElements.Length; i++)
                {
                    folder += @"\" + pathElements[i];
                    // List.Contains uses an exact, case-sensitive match, so a path shared by
                    // several KPIs is added only once.
                    if (!folders.Contains(folder))
                    {
                        folders.Add(folder);
                    }
                }
            }

            // Sorting makes every parent come before its descendants, so it is made first.
            folders.Sort(StringComparer.InvariantCultureIgnoreCase);

            foreach (string folder in folders)
            {
                // The parent is the path less its last element ("\A" for "\A\B", the root for
                // "\A"); a sibling such as "\A B" may sort between "\A" and "\A\B".
                int cut = folder.LastIndexOf('\\');
                // Every path begins with a backslash, so cut is 0 only for a top-level path. For
                // "\Sales\North", cut is 6 and Find receives "\Sales", which was created earlier
                // because it sorts first.
                KpiFolder parent = cut == 0 ? this.rootKpiFolder : this.rootKpiFolder.Find(folder.Substring(0, cut));
                // The new folder is not stored here; it only receives its parent at construction.
                new KpiFolder(parent, folder);
            }
        }
    }
}

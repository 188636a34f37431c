/*
 * Connects project data sources to OLAP databases and exposes the settings stored for them.
 * DatabaseAlias.Login finds the concrete OlapSubSystem above the alias, asks its callback whether
 * the type and driver are supported, lets LoggingIn handlers cancel, and builds the effective
 * connection string once. It then opens the database through the subsystem's DatabaseFactory,
 * which caches open databases by alias name until Logout clears them. Failures are reported
 * through LoggedInFailed. The settings wrappers write every property set straight back to the
 * repository by checking out, changing and updating the attribute. The factory classes make the
 * tree and the databases create these subclasses instead of their base classes.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.Common;
using System.Globalization;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.DatabaseInterfaces;
using Torvodex.Reporting.DatabaseObjectModel;
using Torvodex.Reporting.OlapObjectModel;
using DbOlap = Torvodex.Reporting.DatabaseObjectModel.Olap;

namespace Torvodex.Olap.ObjectModel
{
    /// <summary>
    /// A database alias of the project: the repository's data source with the database it is
    /// logged in to. The alias type is the name of its provider type (Alea, AS, …), the driver the
    /// "Driver" key of its connection string (XMLA when absent).
    /// </summary>
    internal sealed class DatabaseAlias : ProjectDataSource, ISapDatabaseAlias, IDatabaseAliasUserSettings
    {
        /// <summary>
        /// Set only by Login and cleared by Logout; Connected is derived from it, so a null result
        /// from the factory leaves the alias disconnected.
        /// </summary>
        private object database;
        /// <summary>
        /// Null until the first Login or RefreshConnectionString call. Login builds it only while
        /// it is null, so later changes to ConnectionString or to the UI culture reach Login only
        /// after RefreshConnectionString is called again.
        /// </summary>
        private string effectiveConnectionString;
        /// <summary>
        /// Reset to null on login and logout, so the next Cubes access builds a collection for the
        /// database now open.
        /// </summary>
        private Cubes cubes;
        private OlapSettings olapSettings;
        private SapVariableLinks sapVariableLinks;
        /// <summary>
        /// Filled on first access of TheOnlyAlias and then kept, even when it wraps a null alias,
        /// so project aliases added afterwards are not looked up again.
        /// </summary>
        private AliasSettings theOnlyAlias;

        /// <summary>
        /// ClassFactoryDatabaseSourceEx creates one of these for every data source the tree builds.
        /// </summary>
        public DatabaseAlias(DataCollectionBase parent)
            : base(parent, false)
        {
        }

        /// <summary>The OLAP subsystem of the alias's project.</summary>
        public new IOlapSubSystem Parent
        {
            get
            {
                // Null when the project is not an IProject or its OLAP subsystem slot does not
                // hold an IOlapSubSystem. Login and Logout further need the concrete OlapSubSystem
                // type.
                IProject project = Project as IProject;
                return project == null ? null : project.SubSystems[SubSystemType.Olap] as IOlapSubSystem;
            }
        }

        /// <summary>
        /// Also the key DatabaseFactory caches the open database under, compared without regard to
        /// case.
        /// </summary>
        public string UniqueName
        {
            get { return Name; }
        }

        public string DisplayName
        {
            get { return Name; }
        }

        public DatabaseAliasType Type
        {
            get
            {
                // The provider type name is parsed without regard to case, so "alea" gives Alea. A
                // missing provider type, or a name with no matching member, falls back to AS.
                DatabaseAliasType type;
                string name = DatabaseProviderType == null ? null : DatabaseProviderType.Name;
                if (name != null && Enum.TryParse(name, true, out type))
                {
                    return type;
                }
                return DatabaseAliasType.AS;
            }
        }

        public DatabaseProviderEx Provider
        {
            // A new provider object on each call; it holds only the type.
            get { return new DatabaseProviderEx(Type); }
        }

        public ProviderDriver Driver
        {
            get
            {
                ProviderDriver driver;
                // Reads the connection string's "Driver" key, for example "xmla" in
                // "Driver=xmla;Data Source=srv" gives XMLA. A missing key, an unknown value or an
                // unparseable connection string all give XMLA.
                string value = ConnectionValue("Driver");
                if (value != null && Enum.TryParse(value, true, out driver))
                {
                    return driver;
                }
                return ProviderDriver.XMLA;
            }
        }

        public bool IsXmla
        {
            get { return Driver == ProviderDriver.XMLA; }
        }

        /// <summary>Alias types answered by an OLAP server.</summary>
        public bool IsOlap
        {
            get
            {
                // Any alias type not listed here, such as Relational, answers false.
                switch (Type)
                {
                    case DatabaseAliasType.Alea:
                    case DatabaseAliasType.AS:
                    case DatabaseAliasType.MPC:
                    case DatabaseAliasType.Sap:
                    case DatabaseAliasType.TM1:
                        return true;
                    default:
                        return false;
                }
            }
        }

        public DatabaseDescriptor Descriptor
        {
            get
            {
                ProviderType provider;
                // Maps the alias type to ProviderType by member name, without regard to case. An
                // alias type with no same-named ProviderType member becomes Unknown, and the
                // current Driver is paired with it.
                if (!Enum.TryParse(Type.ToString(), true, out provider))
                {
                    provider = ProviderType.Unknown;
                }
                return new DatabaseDescriptor(provider, Driver);
            }
        }

        /// <summary>Whether the connection string carries the report language.</summary>
        public bool ReportLanguageDependant
        {
            // RefreshConnectionString adds the LocaleIdentifier key when this is true.
            get { return UseLanguageOfUser; }
        }

        /// <summary>The user the alias logs in with (empty for the connection string's own).</summary>
        public string UserName { get; set; }

        /// <summary>
        /// Passed to the factory as it is, along with UserName, on each Login that reaches the
        /// open.
        /// </summary>
        public string Password { get; set; }

        public bool Connect { get; set; }

        /// <summary>
        /// Only the user name is checked, so an empty password still counts as sufficient. This is
        /// the same test Login uses to set NeedLoginInfo.
        /// </summary>
        public bool HasSufficientLoginInfo
        {
            get { return !string.IsNullOrEmpty(UserName); }
        }

        public IDatabaseAliasUserSettings CurrentUserSettings
        {
            // Returns the alias itself, so user settings changed through it change the alias's own
            // UserName and Password.
            get { return this; }
        }

        public event EventHandler<DatabaseAliasLoggedInFailedEventArgs> LoggedInFailed;

        private void OnLoggedInFailed(DatabaseAliasLoggedInFailedEventArgs.LogInErrorType error, string message)
        {
            // Raised only by Login: when a cancel happens with login details missing, when the
            // factory throws, or when it returns no database.
            if (LoggedInFailed != null)
                LoggedInFailed(this, new DatabaseAliasLoggedInFailedEventArgs(this, error, message));
        }

        /// <summary>The database logged in to; null while not connected.</summary>
        public object Database
        {
            // Whatever object the driver bridge returned; this class never inspects it.
            get { return database; }
        }

        public bool Connected
        {
            get { return database != null; }
        }

        public event EventHandler<DatabaseAliasLoggingInEventArgs> LoggingIn;

        public event EventHandler<EventArgs> Deleted;

        /// <summary>Opens the database through the subsystem's database factory.</summary>
        public bool Login()
        {
            // An alias that is already connected returns true without raising LoggingIn or
            // touching the factory.
            if (Connected)
            {
                return true;
            }
            // Without the concrete OlapSubSystem the alias has no callback or factory, so login
            // fails with no LoggedInFailed event.
            OlapSubSystem subSystem = Parent as OlapSubSystem;
            if (subSystem == null)
            {
                return false;
            }
            IOlapSubSystemCallback callback = subSystem.Callback;
            // An unsupported type and driver pair also fails silently, with no event raised.
            if (!callback.IsAliasSupported(Type, Driver))
            {
                return false;
            }
            // With no handler attached, login goes ahead even when UserName is empty.
            if (LoggingIn != null)
            {
                // NeedLoginInfo is worked out before the handlers run, from an empty or null
                // UserName.
                DatabaseAliasLoggingInEventArgs e = new DatabaseAliasLoggingInEventArgs(this, string.IsNullOrEmpty(UserName));
                LoggingIn(this, e);
                if (e.Cancel)
                {
                    // A cancel is reported as NotSufficientLoginInfo only when details were
                    // missing; any other cancel just returns false.
                    if (e.NeedLoginInfo)
                        OnLoggedInFailed(DatabaseAliasLoggedInFailedEventArgs.LogInErrorType.NotSufficientLoginInfo, null);
                    return false;
                }
            }
            // An unparseable ConnectionString makes this throw, and because it runs outside the
            // try block below, the exception leaves Login.
            if (effectiveConnectionString == null)
            {
                RefreshConnectionString();
            }
            try
            {
                // When the factory already caches a database under this name, it returns that
                // database without using the descriptor, user or password given here.
                database = subSystem.DatabaseFactory.Open(UniqueName, Descriptor, effectiveConnectionString, UserName, Password);
            }
            catch (Exception ex)
            {
                // The provider's exception message reaches handlers. The database field is
                // unchanged here, and it was null on entry.
                OnLoggedInFailed(DatabaseAliasLoggedInFailedEventArgs.LogInErrorType.ProviderProviderMessage, ex.Message);
                return false;
            }
            // Dropped so that cube wrappers are rebuilt against the newly opened database.
            cubes = null;
            if (!Connected)
                OnLoggedInFailed(DatabaseAliasLoggedInFailedEventArgs.LogInErrorType.ProviderError, null);
            return Connected;
        }

        /// <summary>
        /// Always returns true, including when it was not connected to begin with.
        /// </summary>
        public bool Logout()
        {
            if (!Connected)
            {
                return true;
            }
            OlapSubSystem subSystem = Parent as OlapSubSystem;
            if (subSystem != null && subSystem.DatabaseFactory != null)
            {
                // Removes the cached database so the next Login opens a new one instead of getting
                // this one back from the factory.
                subSystem.DatabaseFactory.ClearCache(UniqueName, false);
            }
            // Only the connection is dropped; the effective connection string is kept for the next
            // Login.
            database = null;
            cubes = null;
            return true;
        }

        /// <summary>
        /// Builds the connection string used at login: the stored one, with the locale of the
        /// current UI culture where the alias follows the report language.
        /// </summary>
        internal void RefreshConnectionString()
        {
            DbConnectionStringBuilder builder = new DbConnectionStringBuilder();
            // DbConnectionStringBuilder treats keys without regard to case. A malformed string
            // makes this assignment throw ArgumentException.
            builder.ConnectionString = ConnectionString ?? string.Empty;
            if (UseLanguageOfUser)
            {
                // Replaces any LocaleIdentifier already present. With a UI culture of de-DE the
                // value is "1031", written with the invariant culture so the digits stay plain.
                builder["LocaleIdentifier"] = CultureInfo.CurrentUICulture.LCID.ToString(CultureInfo.InvariantCulture);
            }
            // The builder writes the string again, so its formatting can differ from the stored
            // ConnectionString even when no locale was added.
            effectiveConnectionString = builder.ConnectionString;
        }

        internal string EffectiveConnectionString
        {
            // Null until the first Login or RefreshConnectionString.
            get { return effectiveConnectionString; }
        }

        public ICubes Cubes
        {
            get
            {
                if (cubes == null)
                {
                    // Built on first use and dropped at each login and logout; the wrapper is
                    // given the alias itself.
                    cubes = new Cubes(this);
                }
                return cubes;
            }
        }

        public IDatabaseAliasCapabilities Capabilities
        {
            // A new capabilities object on each call, built from the alias's current state.
            get { return new DatabaseAliasCapabilities(this); }
        }

        /// <summary>The calculations the project defines on this alias.</summary>
        public ProjectCalculationsEx Calculations
        {
            get
            {
                ProjectAlias alias = TheOnlyAlias.Alias;
                // Null when the data source has no project alias, or when its calculations are not
                // a ProjectCalculationsEx.
                return alias == null ? null : alias.ProjectCalculations as ProjectCalculationsEx;
            }
        }

        /// <summary>The project alias entry of this data source (an alias has one), with its stored settings.</summary>
        public AliasSettings TheOnlyAlias
        {
            get
            {
                if (theOnlyAlias == null)
                {
                    ProjectAlias alias = null;
                    // Takes the first project alias, if any, and ignores the rest.
                    foreach (ProjectAlias a in ProjectAliass)
                    {
                        alias = a;
                        break;
                    }
                    // Wraps null when no project alias exists; the wrapper's settings collections
                    // then return null.
                    theOnlyAlias = new AliasSettings(alias);
                }
                return theOnlyAlias;
            }
        }

        public OlapSettings OlapSettings
        {
            get
            {
                if (olapSettings == null)
                {
                    // Created on first use and kept for the life of the alias object.
                    olapSettings = new OlapSettings(this);
                }
                return olapSettings;
            }
        }

        /// <summary>Links of SAP cube variables to project variables.</summary>
        public SapVariableLinks SapVariableLinks
        {
            get
            {
                // The links live in this object's dictionary; nothing in the class writes them to
                // the repository.
                if (sapVariableLinks == null)
                {
                    sapVariableLinks = new SapVariableLinks();
                }
                return sapVariableLinks;
            }
        }

        public void CheckOut()
        {
            // Checks the alias out through the same updater the settings classes use before
            // changing attributes.
            DWCoreObjectUpdater.CheckOut(this);
        }

        private string ConnectionValue(string key)
        {
            // Returns null for both an unparseable connection string and a missing key. Keys match
            // without regard to case, so "driver" finds "Driver=XMLA" and returns "XMLA".
            DbConnectionStringBuilder builder = new DbConnectionStringBuilder();
            try
            {
                builder.ConnectionString = ConnectionString ?? string.Empty;
            }
            catch (ArgumentException)
            {
                return null;
            }
            object value;
            return builder.TryGetValue(key, out value) ? Convert.ToString(value, CultureInfo.InvariantCulture) : null;
        }

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>The data sources of a project as database aliases.</summary>
    internal sealed class ProjectDataSourcesEx : ProjectDataSources, IDatabaseAliases
    {
        public ProjectDataSourcesEx(DataObjectBase parent)
            : base(parent, false)
        {
        }

        public event EventHandler<DatabaseAliasEventArgs> Added;

        /// <summary>
        /// The as-cast yields null for an entry that is not an IDatabaseAlias.
        /// </summary>
        public new IDatabaseAlias this[string uniqueName]
        {
            get { return base[uniqueName] as IDatabaseAlias; }
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            // Casting to DataCollectionBase makes foreach run over the base collection's own
            // enumeration.
            foreach (object alias in (DataCollectionBase)this)
            {
                yield return alias;
            }
        }

        IEnumerator<IDatabaseAlias> IEnumerable<IDatabaseAlias>.GetEnumerator()
        {
            foreach (object alias in (DataCollectionBase)this)
            {
                // A hard cast: an entry that is not an IDatabaseAlias throws InvalidCastException.
                // Entries made by ClassFactoryDatabaseSourceEx are all DatabaseAlias, so they fit.
                yield return (IDatabaseAlias)alias;
            }
        }
    }

    /// <summary>The tree creates the project's data sources as database aliases.</summary>
    internal sealed class ClassFactoryDatabaseSourceEx : ClassFactoryDatabaseSource
    {
        protected override ProjectDataSource CreateProjectDataSource(DataCollectionBase Parent, bool ReadOnly)
        {
            // Every data source the tree creates is a DatabaseAlias, which lets the typed
            // enumeration and indexer above cast its entries.
            return new DatabaseAlias(Parent);
        }

        protected override ProjectDataSources CreateProjectDataSources(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectDataSourcesEx(Parent);
        }
    }

    /// <summary>A kind of database the subsystem can connect to.</summary>
    public interface IDatabaseProvider
    {
        DatabaseAliasType Type { get; }
        /// <summary>
        /// In DatabaseProviderEx this is false only for Relational, DataLink and BIS.
        /// </summary>
        bool IsODBO { get; }
    }

    public interface IDatabaseProviders : IEnumerable<IDatabaseProvider>
    {
        int Count { get; }
    }

    public interface IDatabaseProviderTypes : IEnumerable<IDatabaseProviderType>
    {
        IDatabaseProviderType Add(IDatabaseProvider provider, string uniqueName, string caption, string description);
    }

    internal sealed class DatabaseProviderEx : IDatabaseProvider
    {
        private readonly DatabaseAliasType type;

        public DatabaseProviderEx(DatabaseAliasType type)
        {
            this.type = type;
        }

        public DatabaseAliasType Type
        {
            get { return type; }
        }

        /// <summary>Whether the database is reached as OLE DB for OLAP (cubes with dimensions).</summary>
        public bool IsODBO
        {
            // For example, TM1 and AS give true, and any type outside the three excluded ones
            // counts as ODBO.
            get { return type != DatabaseAliasType.Relational && type != DatabaseAliasType.DataLink && type != DatabaseAliasType.BIS; }
        }
    }

    /// <summary>The connection types the subsystem registers, in registration order.</summary>
    internal sealed class DatabaseProvidersEx : IDatabaseProviders
    {
        private readonly IOlapSubSystem parent;
        /// <summary>
        /// Keeps the order of Add calls and allows duplicates.
        /// </summary>
        private readonly List<IDatabaseProvider> providers = new List<IDatabaseProvider>();

        public DatabaseProvidersEx(IOlapSubSystem parent)
        {
            this.parent = parent;
        }

        public IOlapSubSystem Parent
        {
            get { return parent; }
        }

        public void Add(DatabaseAliasType type)
        {
            // There is no duplicate check, so adding AS twice makes Count 2.
            providers.Add(new DatabaseProviderEx(type));
        }

        public int Count
        {
            get { return providers.Count; }
        }

        public IEnumerator<IDatabaseProvider> GetEnumerator()
        {
            return providers.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return providers.GetEnumerator();
        }
    }

    /// <summary>
    /// The project alias entry of a data source, with the cube and dimension settings stored for
    /// it in the repository (its cube and dimension attributes).
    /// </summary>
    internal sealed class AliasSettings
    {
        /// <summary>
        /// May be null when the data source has no project alias.
        /// </summary>
        private readonly ProjectAlias alias;

        public AliasSettings(ProjectAlias alias)
        {
            this.alias = alias;
        }

        public ProjectAlias Alias
        {
            get { return alias; }
        }

        public ICubeSettingsCollection ProjectCubeAttributes
        {
            // A new wrapper on each call, over the repository's live collection.
            get { return alias == null ? null : new CubeSettingsCollection(alias.ProjectCubeAttributes); }
        }

        public IDimensionSettingsCollection ProjectDimensionAttributes
        {
            get { return alias == null ? null : new DimensionSettingsCollection(alias.ProjectDimensionAttributes); }
        }
    }

    /// <summary>Maps the cache modes to the repository's cache types.</summary>
    internal static class CacheModes
    {
        public static CacheMode Of(ProjectCacheType type)
        {
            // Walks the repository enum and compares each member's Guid with the cache type's ID.
            // On a match it parses the same member name into CacheMode, and that parse throws when
            // CacheMode has no member of that name. A null type never matches, so the result is
            // Unknown.
            foreach (EProjectCacheType t in Enum.GetValues(typeof(EProjectCacheType)))
            {
                if (type != null && ProjectCacheType.GetEnumID(t) == type.ID)
                {
                    return (CacheMode)Enum.Parse(typeof(CacheMode), t.ToString());
                }
            }
            return CacheMode.Unknown;
        }

        public static Guid IDOf(CacheMode mode)
        {
            // The inverse mapping, by member name: a CacheMode with no same-named
            // EProjectCacheType member makes Enum.Parse throw ArgumentException.
            return ProjectCacheType.GetEnumID((EProjectCacheType)Enum.Parse(typeof(EProjectCacheType), mode.ToString()));
        }
    }

    /// <summary>The stored settings of one cube (a cube attribute of the alias), saved as they are set.</summary>
    internal sealed class CubeSettings : ICubeSettings
    {
        private readonly ProjectCubeAttribute attribute;

        public CubeSettings(ProjectCubeAttribute attribute)
        {
            this.attribute = attribute;
        }

        public string Cube
        {
            get { return attribute.CubeName; }
        }

        /// <summary>A stored override belongs to a cube the user reaches.</summary>
        public bool Accessible
        {
            get { return true; }
            set { }
        }

        public System.Xml.XmlDocument DefaultView
        {
            get
            {
                // Each get parses a new XmlDocument, so edits to the returned view are stored only
                // when it is assigned back. Malformed stored XML makes LoadXml throw an
                // XmlException.
                if (string.IsNullOrEmpty(attribute.XMLDefaultView))
                {
                    return null;
                }
                System.Xml.XmlDocument view = new System.Xml.XmlDocument();
                view.LoadXml(attribute.XMLDefaultView);
                return view;
            }
            // Assigning null clears the stored view; otherwise the document's OuterXml is stored.
            set { Save(() => attribute.XMLDefaultView = value == null ? null : value.OuterXml); }
        }

        public bool UseValueCache
        {
            get { return attribute.IsListResultCache; }
            set { Save(() => attribute.IsListResultCache = value); }
        }

        public bool UseAttributeCache
        {
            get { return attribute.IsAttributeCache; }
            set { Save(() => attribute.IsAttributeCache = value); }
        }

        public CacheMode DimensionCacheMode
        {
            get { return CacheModes.Of(attribute.ProjectCacheType); }
            set { Save(() => attribute.IDProjectCacheType = CacheModes.IDOf(value)); }
        }

        public string RefreshMode
        {
            get { return attribute.RefreshDefinition; }
            set { Save(() => attribute.RefreshDefinition = value); }
        }

        /// <summary>
        /// Every setter makes its own check-out, change and update round trip, so setting three
        /// properties gives three updates. If the change throws, Update is skipped.
        /// </summary>
        private void Save(Action change)
        {
            DWCoreObjectUpdater.CheckOut(attribute);
            change();
            DWCoreObjectUpdater.Update(attribute);
        }
    }

    /// <summary>The stored settings of one dimension (a dimension attribute of the alias), saved as they are set.</summary>
    internal sealed class DimensionSettings : IDimensionSettings
    {
        private readonly ProjectDimensionAttribute attribute;

        public DimensionSettings(ProjectDimensionAttribute attribute)
        {
            this.attribute = attribute;
        }

        public string Cube { get { return attribute.CubeName; } }
        public string Dimension { get { return attribute.DimensionName; } }

        /// <summary>A stored override belongs to a dimension the user reaches.</summary>
        public bool Accessible
        {
            get { return true; }
            set { }
        }

        public bool UseAttributeCache
        {
            get { return attribute.IsAttributeCache; }
            set { Save(() => attribute.IsAttributeCache = value); }
        }

        public CacheMode DimensionCacheMode
        {
            get { return CacheModes.Of(attribute.ProjectCacheType); }
            set { Save(() => attribute.IDProjectCacheType = CacheModes.IDOf(value)); }
        }

        public string RefreshMode
        {
            get { return attribute.RefreshDefinition; }
            set { Save(() => attribute.RefreshDefinition = value); }
        }

        public string PrimaryAttributeCube
        {
            get { return attribute.PrimaryAttributeCubeName; }
            set { Save(() => attribute.PrimaryAttributeCubeName = value); }
        }

        public string PrimaryAttributeField
        {
            get { return attribute.PrimaryAttributeFieldName; }
            set { Save(() => attribute.PrimaryAttributeFieldName = value); }
        }

        public string SecondaryAttributeCube
        {
            get { return attribute.SecondaryAttributeCubeName; }
            set { Save(() => attribute.SecondaryAttributeCubeName = value); }
        }

        public string SecondaryAttributeField
        {
            get { return attribute.SecondaryAttributeFieldName; }
            set { Save(() => attribute.SecondaryAttributeFieldName = value); }
        }

        /// <summary>
        /// Same round trip as CubeSettings.Save: check out, apply the change, update, once per
        /// property set.
        /// </summary>
        private void Save(Action change)
        {
            DWCoreObjectUpdater.CheckOut(attribute);
            change();
            DWCoreObjectUpdater.Update(attribute);
        }
    }

    /// <summary>The cube attributes of an alias, found by cube name without regard to case.</summary>
    internal sealed class CubeSettingsCollection : ICubeSettingsCollection
    {
        private readonly ProjectCubeAttributes attributes;

        public CubeSettingsCollection(ProjectCubeAttributes attributes)
        {
            this.attributes = attributes;
        }

        public ICubeSettings Find(string cube)
        {
            // Returns a new wrapper for the first cube attribute whose name matches without regard
            // to case, or null when none matches. A null cube matches an attribute whose CubeName
            // is null.
            foreach (ProjectCubeAttribute attribute in attributes)
            {
                if (string.Compare(attribute.CubeName, cube, true) == 0)
                {
                    return new CubeSettings(attribute);
                }
            }
            return null;
        }

        public ICubeSettings Add(string cube)
        {
            // There is no duplicate check: adding "Sales" twice stores two attributes, and Find
            // then returns the first of them.
            ProjectCubeAttribute attribute = attributes.Add();
            attribute.CubeName = cube;
            DWCoreObjectUpdater.Update(attribute);
            return new CubeSettings(attribute);
        }
    }

    /// <summary>The dimension attributes of an alias, found by cube and dimension name without regard to case.</summary>
    internal sealed class DimensionSettingsCollection : IDimensionSettingsCollection
    {
        private readonly ProjectDimensionAttributes attributes;

        public DimensionSettingsCollection(ProjectDimensionAttributes attributes)
        {
            this.attributes = attributes;
        }

        public IDimensionSettings Find(string cube, string dimension)
        {
            foreach (ProjectDimensionAttribute attribute in attributes)
            {
                // Null and empty cube names are treated as equal on both sides, so Find(null,
                // "Time") matches an attribute with cube "" and dimension "time". Dimension names
                // get no such treatment.
                if (string.Compare(attribute.CubeName ?? string.Empty, cube ?? string.Empty, true) == 0 &&
                    string.Compare(attribute.DimensionName, dimension, true) == 0)
                {
                    return new DimensionSettings(attribute);
                }
            }
            return null;
        }

        public IDimensionSettings Add(string cube, string dimension)
        {
            // Like CubeSettingsCollection.Add, this stores a new attribute even when one for the
            // same cube and dimension already exists.
            ProjectDimensionAttribute attribute = attributes.Add();
            attribute.CubeName = cube;
            attribute.DimensionName = dimension;
            DWCoreObjectUpdater.Update(attribute);
            return new DimensionSettings(attribute);
        }
    }

    /// <summary>Links of the SAP variables of cubes (cube, variable) to project variables.</summary>
    internal sealed class SapVariableLinks
    {
        /// <summary>
        /// Keys combine cube and variable and are compared without regard to case.
        /// </summary>
        private readonly Dictionary<string, Guid> links = new Dictionary<string, Guid>(StringComparer.OrdinalIgnoreCase);

        public Guid FindLink(string cube, string variable)
        {
            Guid id;
            // Guid.Empty stands for "no link".
            return links.TryGetValue(Key(cube, variable), out id) ? id : Guid.Empty;
        }

        public void AddLink(string cube, string variable, Guid variableID)
        {
            // A second link for the same pair replaces the first.
            links[Key(cube, variable)] = variableID;
        }

        public void RemoveLink(string cube, string variable)
        {
            // Removing a pair that has no link does nothing.
            links.Remove(Key(cube, variable));
        }

        private static string Key(string cube, string variable)
        {
            // The newline keeps pairs apart: ("A", "BC") gives "A\nBC" while ("AB", "C") gives
            // "AB\nC". Two keys can only collide when a name itself contains a newline.
            return cube + "\n" + variable;
        }
    }

    /// <summary>A variable of an SAP query cube, linked to a project variable.</summary>
    public interface ISapVariable
    {
        string UniqueName { get; }
        string Name { get; }
        bool Mandatory { get; }
        ISapDatabaseAlias Parent { get; }
        ICube Cube { get; }
        Torvodex.Common.ObjectModel.IVariable Variable { get; set; }
        string Value { get; }
        bool IsValid { get; }
    }

    /// <summary>The SAP variables of a cube with the cube wrapper that read them.</summary>
    internal sealed class SapVariablesEx : DbOlap.SapVariables
    {
        /// <summary>
        /// OlapFactoryEx does not set this when it creates the collection.
        /// </summary>
        public Cube Cube { get; set; }
    }

    /// <summary>Has the databases create the SAP variables as the object model's classes.</summary>
    internal sealed class OlapFactoryEx : DbOlap.IOlapFactory
    {
        private readonly OlapSubSystem subSystem;

        public OlapFactoryEx(OlapSubSystem subSystem)
        {
            this.subSystem = subSystem;
        }

        public DbOlap.SapVariables CreateSapVariables(object databaseAlias, string cubeUniqueName)
        {
            // The alias arrives untyped and is stored as given, together with the cube's unique
            // name.
            return new SapVariablesEx { ParentDatabaseAlias = databaseAlias, ParentCubeUniqueName = cubeUniqueName };
        }

        public DbOlap.SapVariable CreateSapVariable(DbOlap.SapVariables parent)
        {
            return new SapVariableEx(parent);
        }
    }
}

namespace Torvodex.Reporting.DatabaseObjectModel
{
    /// <summary>
    /// Opens the databases of aliases through the host's driver bridge and keeps the open ones
    /// (up to the cache size, when a cache is set up) until their alias clears them.
    /// </summary>
    public sealed class DatabaseFactory : IDisposable
    {
        private readonly IObjectModelRoot root;
        private readonly IDatabaseDriverBridge bridge;
        /// <summary>
        /// Open databases keyed by alias name without regard to case. Entries are only added while
        /// cacheSize is above zero.
        /// </summary>
        private readonly Dictionary<string, object> open = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        /// <summary>
        /// Zero until InitializeCache is called, and while it is zero nothing is cached.
        /// </summary>
        private int cacheSize;

        public DatabaseFactory(IObjectModelRoot root, IDatabaseDriverBridge bridge)
        {
            this.root = root;
            this.bridge = bridge;
        }

        /// <summary>Whether an OLAP server keeps cells written as zero instead of deleting them.</summary>
        public bool OlapServerDoNotDeleteOnZero { get; set; }

        public Olap.IOlapFactory OlapFactory { get; set; }

        public int CacheSize
        {
            get { return cacheSize; }
        }

        public void InitializeCache(int size)
        {
            // Existing entries are not trimmed here; a smaller size takes effect at the next
            // insert into a full cache.
            cacheSize = size;
        }

        /// <summary>
        /// The database behind the connection string, or null when the host gave no driver bridge
        /// or the driver refused.
        /// </summary>
        public object Open(string alias, DatabaseDescriptor descriptor, string connectionString, string user, string password)
        {
            object database;
            // A cached database is returned regardless of the descriptor, connection string or
            // credentials passed in.
            if (open.TryGetValue(alias, out database))
            {
                return database;
            }
            if (bridge == null)
            {
                root.ApplicationLog.Warning(LogId.OlapSubSystem, "No database driver bridge: alias '{0}' cannot log in.", alias);
                return null;
            }
            // A null result from the bridge is returned as it is and never cached.
            database = bridge.Open(descriptor, connectionString, user, password);
            if (database != null && cacheSize > 0)
            {
                if (open.Count >= cacheSize)
                {
                    // A full cache is emptied completely, not by a single entry. With size 2 and A
                    // and B cached, opening C leaves only C. The dropped databases are not
                    // disposed here.
                    open.Clear();
                }
                open[alias] = database;
            }
            return database;
        }

        /// <summary>Forgets the open database of the alias.</summary>
        public void ClearCache(string alias, bool onlyVolatile)
        {
            // A null alias is ignored.
            if (alias != null)
            {
                open.Remove(alias);
            }
        }

        public void Dispose()
        {
            // Only cached databases are disposed; databases opened while caching was off, or
            // dropped by an earlier clear, are not reached here.
            foreach (object database in open.Values)
            {
                IDisposable disposable = database as IDisposable;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
            open.Clear();
        }
    }
}

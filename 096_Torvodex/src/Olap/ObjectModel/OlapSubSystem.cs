/*
 * Provides the OLAP subsystem of a project: it exposes the project's lists, data source aliases,
 * string hierarchies and providers, resolves list context objects, and hands out list executors
 * and transformers. Most helpers are built lazily on first read and then reused. The list executor
 * factory and the database factory are created only inside SetCallback, which runs on the first
 * read of Callback (directly or through ClientCache). GetListExecutor, GetListTransformer,
 * ClearCache and DatabaseFactory therefore depend on that read having happened. After it, setting
 * changes from the callback and language changes from the common subsystem are pushed into the
 * factories and into connected aliases.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.IO;
using System.ComponentModel;
using System.Resources;
using Dorveren.Reporting.DataProvider;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.DatabaseObjectModel;
using Torvodex.Reporting.DatabaseObjectModel.Olap;
using Torvodex.Common.ObjectModel;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.OlapObjectModel.Resources;
using Torvodex.List.Executor.ListObjectModel;
using Torvodex.List.Executor.ListToMdx;
using Torvodex.List.Executor;
using Torvodex.List;
using Torvodex.Reporting.OlapObjectModel.ClientCache;
using Torvodex.Reporting.CommonObjectModel;
using Torvodex.Olap.ObjectModel.Services;
using Torvodex.Reporting.DatabaseInterfaces;

namespace Torvodex.Olap.ObjectModel
{
    internal sealed class OlapSubSystem : IOlapSubSystem, IOlapMetaDataMemberProvider
    {
        /// <summary>
        /// Static, so every OlapSubSystem instance reports the same ID, and Equals and GetHashCode
        /// are built on it.
        /// </summary>
        private static Guid id = new Guid("4084E55E-E4B6-45EE-B698-2328D568422F");

        /// <summary>
        /// Owning project, the source of the lists, aliases, string hierarchies and provider types
        /// exposed below.
        /// </summary>
        private Project project;
        /// <summary>
        /// Created on the first GetService call and then reused.
        /// </summary>
        private OlapSubSystemService service = null;
        /// <summary>
        /// Stays null until Callback is first read. From then on it holds the passed callback or
        /// the default OlapSubSystemCallback.
        /// </summary>
        private IOlapSubSystemCallback callback = null;

        /// <summary>
        /// Object model root reached from the project in the constructor. It supplies the log, the
        /// message stack, the application info and the formula evaluator.
        /// </summary>
        private IObjectModelRoot rootOM;
        /// <summary>
        /// Built in SetCallback together with databaseFactory. Both are null before Callback has
        /// been read.
        /// </summary>
        private ListExecutorFactory listExecutor;
        private DatabaseFactory databaseFactory;

        private DatabaseProvidersEx providers = null;
        private SubLists variableLists = null;

        /// <summary>
        /// Stays null until ClientCache is first read.
        /// </summary>
        private Cache clientCache = null;

        private RepositoryOlapMetaDataMember olapMetaDataMember = null;
        /// <summary>
        /// Created once and wrapped around this subsystem. GetListExecutor reuses it for the
        /// meta-data string hierarchy.
        /// </summary>
        public IOlapMetaDataMember OlapMetaDataMember
        {
            get
            {
                if (null == olapMetaDataMember)
                {
                    olapMetaDataMember = new RepositoryOlapMetaDataMember(this);
                }

                return olapMetaDataMember;
            }
        }

        public OlapSubSystem(Project _project)
        {
            project = _project;

            ClassFactoryManager factory = project.Parent.Root().Factory;

            // Each extended class factory is registered only when the root factory has none. An
            // earlier registration is kept, and a second subsystem on the same root does not
            // replace it.
            if (!factory.IsClassFactoryListSet())
            {
                factory.SetClassFactoryList(new ClassFactoryListEx());
            }
            if (!factory.IsClassFactoryDatabaseSourceSet())
            {
                factory.SetClassFactoryDatabaseSource(new ClassFactoryDatabaseSourceEx());
            }
            if (!factory.IsClassFactoryStringHierarchySet())
            {
                factory.SetClassFactoryStringHierarchy(new ClassFactoryStringHierarchyEx());
            }

            // Three Parent steps up from the project's parent reach the object model root used for
            // logging and formula evaluation.
            rootOM = (project as IProject).Parent.Parent.Parent;
        }

        /// <summary>
        /// Reading this.Callback here can trigger SetCallback, so the first ClientCache access may
        /// also create both factories.
        /// </summary>
        private void InitializeClientCache()
        {
            string cacheDirectory;

            GetClientCacheDirectory(out cacheDirectory);

            // The cache is handed the application log, the callback and the fixed cache directory.
            clientCache = new FileSystemCache(ApplicationLog, this.Callback, cacheDirectory);
        }

        public Cache ClientCache
        {
            get
            {
                if (null == clientCache)
                {
                    InitializeClientCache();
                }

                return clientCache;
            }
        }

        #region Section of IOlapSubSystem

        public Guid ID
        {
            get { return id; }
        }

        public SubSystemType Type
        {
            get { return SubSystemType.Olap; }
        }

        public string Name
        {
            get { return "OlapSubSystem"; }
        }

        public string Description
        {
            get { return Strings.OlapSubSystem_Description; }
        }

        public IProject Parent
        {
            get { return project as IProject; }
        }

        public IContextObjects ContextObjects
        {
            get { return this; }
        }

        public IDatabaseProviders Providers
        {
            get
            {
                // Built once. The eight alias types are added in this order, and later reads
                // return the same collection.
                if (null == providers)
                {
                    providers = new DatabaseProvidersEx(this as IOlapSubSystem);

                    providers.Add(DatabaseAliasType.Alea);
                    providers.Add(DatabaseAliasType.AS);
                    providers.Add(DatabaseAliasType.DataLink);
                    providers.Add(DatabaseAliasType.MPC);
                    providers.Add(DatabaseAliasType.Sap);
                    providers.Add(DatabaseAliasType.TM1);
                    providers.Add(DatabaseAliasType.Relational);
                    providers.Add(DatabaseAliasType.BIS);
                }

                return providers;
            }
        }

        public IDatabaseProviderTypes ProviderTypes
        {
            get { return project.DatabaseProviderTypes as IDatabaseProviderTypes; }
        }

        public ILists Lists
        {
            get { return project.ProjectLists as ILists; }
        }

        public ILists VariableLists
        {
            get 
            {
                // Built on first read as a sublist collection of the VariableLists kind, owned by
                // this subsystem.
                if (null == variableLists)
                {
                    variableLists = new SubLists(this as IOlapSubSystem, ListCollectionType.VariableLists);
                }
                return variableLists;
            }
        }

        public IDatabaseAliases DatabaseAliases
        {
            get { return project.ProjectDataSources as IDatabaseAliases; }
        }

        /// <summary>
        /// Goes through the helper so the project's collection gets this subsystem as its parent
        /// before the first use.
        /// </summary>
        public IStringHierarchyCollection StringHierarchies
        {
            get { return AssignParentToStringHierarchyCollection(); }
        }

        /// <summary>
        /// A null alias is ignored. Otherwise the cache is cleared by the alias unique name through
        /// databaseFactory, which exists only after Callback has been read.
        /// </summary>
        public void ClearCache(IDatabaseAlias alias, bool onlyVolatile)
        {
            if (null == alias)
            {
                return;
            }

            databaseFactory.ClearCache(alias.UniqueName, onlyVolatile);
        }
        #endregion

        #region Section of IOlapSubSystem2

        /// <summary>
        /// Only IListCalculationService is served. Any other type throws ArgumentException,
        /// although the service object has already been created by then.
        /// </summary>
        public object GetService(Type serviceType)
        {
            if (null == service)
            {
                service = new OlapSubSystemService(this);
            }

            if (serviceType == typeof(IListCalculationService))
            {
                return service;
            }
            else
            {
                throw new ArgumentException("IOlapSubSystem: Not supported service.");
            }
        }
        #endregion

        #region Section of IDispose

        /// <summary>
        /// Disposes only the database factory, and only if SetCallback has created it.
        /// </summary>
        public void Dispose()
        {
            if (null != databaseFactory)
            {
                databaseFactory.Dispose();
            }
        }
        #endregion

        #region Section of IContextObjects

        /// <summary>
        /// Resolves only List context objects, looked up by ID in the project lists. Other types, a
        /// null id or an unknown list give null.
        /// </summary>
        public IContextObject Find(ContextObjectID id)
        {
            if (null == id)
            {
                return null;
            }

            if (id.Type == ContextObjectType.List)
            {
                IList list = Lists[id.ID];
                if (null != list)
                {
                    return list.ContextObject;
                }
            }
            return null;
        }

        public IContextObject Find(ContextObjectType type, string name)
        {
            if (type == ContextObjectType.List)
            {
                IList list = Lists[name];
                if (null != list)
                {
                    return list.ContextObject;
                }
            }
            return null;
        }

        /// <summary>
        /// The context argument is not used. The lookup is the same as without context.
        /// </summary>
        public IContextObject Find(ContextObjectID id, IContextObject context)
        {
            return Find(id);
        }

        public IContextObject Find(ContextObjectType type, string name, IContextObject context)
        {
            return Find(type, name);
        }
        #endregion

        /// <summary>
        /// Since id is static, every instance produces this same hash.
        /// </summary>
        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }

        /// <summary>
        /// Requires the exact same runtime type and then compares the static ID, so any two
        /// OlapSubSystem instances compare equal.
        /// </summary>
        public override bool Equals(object obj)
        {
            if ((null == obj) || (GetType() != obj.GetType()))
            {
                return false;
            }

            return (ID == (obj as IOlapSubSystem).ID);
        }

        public override string ToString()
        {
            return this.Name;
        }

        /// <summary>
        /// Set to false after the parent has been assigned once, so later reads skip the
        /// assignment.
        /// </summary>
        private bool assignParentToStringHierarchies = true;
        private IStringHierarchyCollection AssignParentToStringHierarchyCollection()
        {
            // Each call reads the collection from the project again. Only the first call sets its
            // ParentOlapSubSystem.
            IStringHierarchyCollection stringHierarchies = project.ProjectStringHierarchys as IStringHierarchyCollection;

            if (assignParentToStringHierarchies)
            {
                (stringHierarchies as ProjectStringHierarchiesEx).ParentOlapSubSystem = this;
                assignParentToStringHierarchies = false;
            }

            return stringHierarchies;
        }

        public Project Project
        {
            get { return project; }
        }

        public IObjectModelRoot ObjectModelRoot
        {
            get { return rootOM; }
        }

        public IApplicationInfo ApplicationInfo
        {
            get { return rootOM.ApplicationInfo; }
        }

        public IApplicationLog ApplicationLog
        {
            get { return rootOM.ApplicationLog; }
        }

        public IMessageStack MessageStack
        {
            get { return rootOM.MessageStack; }
        }

        public DatabaseFactory DatabaseFactory
        {
            get { return databaseFactory; }
        }

        /// <summary>
        /// The first read calls SetCallback(null). That always takes the fallback path: it logs a
        /// warning and builds the default callback along with both factories.
        /// </summary>
        public IOlapSubSystemCallback Callback
        {
            get
            {
                if (null == callback)
                {
                    SetCallback(null);
                }
                return callback;
            }
        }

        /// <summary>
        /// Returns false when the given callback is not an IOlapSubSystemCallback and the default
        /// was used instead. In both cases the factories are built and the handlers are attached.
        /// </summary>
        private bool SetCallback(ISubSystemCallback _callback)
        {
            bool success = true;

            callback = _callback as IOlapSubSystemCallback;

            if (null == callback)
            {
                rootOM.ApplicationLog.Warning(LogId.OlapSubSystem, "Callback passed to olap subsystem is of wrong type '{0}'.", ((null != _callback) ? _callback.GetType().ToString() : "unknown"));

                callback = new OlapSubSystemCallback();
                success = false;
            }

            // The factories take their sub-callbacks from whichever callback was chosen. The
            // default callback supplies null for both.
            listExecutor = new ListExecutorFactory(rootOM, callback.ListExecutorCallback);
            databaseFactory = new DatabaseFactory(rootOM, callback.DatabaseDriverBridge);
            databaseFactory.OlapServerDoNotDeleteOnZero = callback.OlapServerDoNotDeleteOnZero;

            // The OLAP factory holds this subsystem, so objects it creates can reach back to the
            // project and the root.
            databaseFactory.OlapFactory = new OlapFactoryEx(this);

            // The cache is set up only for a positive size. The default callback's 0 leaves
            // InitializeCache uncalled.
            if (0 < callback.DatabaseCacheSize)
            {
                databaseFactory.InitializeCache(callback.DatabaseCacheSize);
            }

            // A positive count enables the limit: 500 gives SetMaximumListElements(500, true).
            // Zero or a negative value gives (0, false), which disables it.
            int count = callback.MaximumListMemberCount;

            if (0 < count)
            {
                listExecutor.SetMaximumListElements(count, true);
            }
            else
            {
                listExecutor.SetMaximumListElements(0, false);
            }

            // These subscriptions keep the factories and connected aliases in step with later
            // changes. They are attached each time SetCallback runs.
            callback.SettingChanged += new EventHandler<SettingChangedEventArgs>(OnSettingChanged);
            (Parent.SubSystems[SubSystemType.Common] as ICommonSubSystem).LanguageChanged += new EventHandler<LanguageEventArgs>(OnLanguageChanged);
            return success;
        }

        /// <summary>
        /// The event args only name the changed setting. The new value is read from the callback
        /// again. A cache size of zero or less leaves the current cache as it is.
        /// </summary>
        private void OnSettingChanged(object sender, SettingChangedEventArgs e)
        {
            if (e.ChangedSetting == SettingChangedEventArgs.Setting.MaximumListMemberCount)
            {
                int count = callback.MaximumListMemberCount;

                if (0 < count)
                {
                    listExecutor.SetMaximumListElements(count, true);
                }
                else
                {
                    listExecutor.SetMaximumListElements(0, false);
                }
            }
            else if (e.ChangedSetting == SettingChangedEventArgs.Setting.DatabaseCacheSize)
            {
                if (0 < callback.DatabaseCacheSize)
                {
                    databaseFactory.InitializeCache(callback.DatabaseCacheSize);
                }
            }
            else if (e.ChangedSetting == SettingChangedEventArgs.Setting.OlapServerDoNotDeleteOnZero)
            {
                databaseFactory.OlapServerDoNotDeleteOnZero = callback.OlapServerDoNotDeleteOnZero;
            }
        }

        /// <summary>
        /// Only connected aliases marked as report-language dependent are cycled through logout,
        /// connection string refresh and login, so the new language reaches their connections.
        /// </summary>
        private void OnLanguageChanged(object sender, LanguageEventArgs e)
        {
            foreach (IDatabaseAlias alias in DatabaseAliases)
            {
                if (alias.ReportLanguageDependant == true && alias.Connected == true)
                {
                    // A failed logout or login is only logged at debug level. Processing goes on
                    // with the same alias and then the next one.
                    if (alias.Logout() == false)
                    {
                        rootOM.ApplicationLog.Debug(LogId.OlapSubSystem, "DatabaseAlias: Relogin due to language change of alias '{0}' failed.", alias.UniqueName);
                    }

                    (alias as DatabaseAlias).RefreshConnectionString(); // Update connection string (language part)
                    if (alias.Login() == false)
                    {
                        rootOM.ApplicationLog.Debug(LogId.OlapSubSystem, "DatabaseAlias: Relogin due to language change of alias '{0}' failed.", alias.UniqueName);
                    }
                }
            }
        }

        /// <summary>
        /// Delegates to the list executor factory, so Callback must have been read first.
        /// </summary>
        public IListTransformer GetListTransformer(IOlapDatabase database)
        {
            return listExecutor.GetServerListTransformer(database);
        }

        /// <summary>
        /// Works out the parent name from the model and defers to the string overload. The flags
        /// are tested in the order Server, String, DataLink, BIS, and the first match wins. Client
        /// and Relational lists leave parentName null, which the other overload does not use for
        /// them.
        /// </summary>
        public IListExecutor GetListExecutor(ListType type, ListModel listModel, IContextObject context)
        {
            string parentName = null;

            if ((type & ListType.Server) == ListType.Server)
            {
                ServerListModel serverModel = listModel as ServerListModel;
                parentName = serverModel.Alias.Value;

                // A name of Expression type is evaluated against the context, for example a
                // formula that yields an alias name. With no context, the raw expression text
                // itself is used as the name.
                if (serverModel.Alias.Type == Torvodex.List.Executor.ListObjectModel.ValueType.Expression)
                {
                    if (context != null)
                    {
                        parentName = rootOM.FormulaEvaluator.Calculate(parentName, context);
                    }
                }
            }
            else if ((type & ListType.String) == ListType.String)
            {
                StringListModel stringModel = listModel as StringListModel;
                parentName = stringModel.HierarchyUName.Value;

                if (stringModel.HierarchyUName.Type == Torvodex.List.Executor.ListObjectModel.ValueType.Expression)
                {
                    if (context != null)
                    {
                        parentName = rootOM.FormulaEvaluator.Calculate(parentName, context);
                    }
                }
            }
            else if ((type & ListType.DataLink) == ListType.DataLink)
            {
                DataLinkListModel dataLinkModel = listModel as DataLinkListModel;
                parentName = dataLinkModel.Alias.Value;

                if (dataLinkModel.Alias.Type == Torvodex.List.Executor.ListObjectModel.ValueType.Expression)
                {
                    if (context != null)
                    {
                        parentName = rootOM.FormulaEvaluator.Calculate(parentName, context);
                    }
                }
            }
            else if ((type & ListType.BIS) == ListType.BIS)
            {
                BISListModel bisModel = listModel as BISListModel;
                parentName = bisModel.Alias.Value;

                if (bisModel.Alias.Type == Torvodex.List.Executor.ListObjectModel.ValueType.Expression)
                {
                    if (context != null)
                    {
                        parentName = rootOM.FormulaEvaluator.Calculate(parentName, context);
                    }
                }
            }

            return GetListExecutor(type, parentName);
        }

        /// <summary>
        /// Dispatches on the list type flags in the order Server, String, Client, Relational,
        /// DataLink, BIS and returns an executor bound to the named alias or hierarchy.
        /// </summary>
        public IListExecutor GetListExecutor(ListType type, string parentName)
        {
            if ((type & ListType.Server) == ListType.Server)
            {
                // Server, DataLink and BIS lists need an alias of this name that is currently
                // connected. Otherwise NullReferenceException is thrown with the alias name.
                DatabaseAlias alias = DatabaseAliases[parentName] as DatabaseAlias;
                if (null == alias)
                {
                    throw new NullReferenceException("Database alias '" + parentName + "' not found.");
                }

                if (!alias.Connected)
                {
                    throw new NullReferenceException("Database alias '" + parentName + "' not connected.");
                }

                return listExecutor.GetServerListExecutor(alias.Database as IOlapDatabase);
            }
            else if ((type & ListType.String) == ListType.String)
            {
                // A direct cast, so the hierarchy must be a ProjectStringHierarchyEx. A missing
                // name gives the not-found exception below.
                ProjectStringHierarchyEx ProjStrHierarchy = (ProjectStringHierarchyEx)StringHierarchies[parentName];
                if (null == ProjStrHierarchy)
                {
                    throw new NullReferenceException("Hierarchy '" + parentName + "' not found.");
                }

                // The reserved meta-data hierarchy is served from OlapMetaDataMember and not from
                // the hierarchy's own data.
                if (ProjStrHierarchy.Name == ProjectStringHierarchyEx.OlapMetaDataHierarchyName)
                {
                    return listExecutor.GetOlapMetaDataListExecutor(OlapMetaDataMember);
                }

                return listExecutor.GetCustomListExecutor(ProjStrHierarchy.GetHierarchy());
            }
            else if ((type & ListType.Client) == ListType.Client)
            {
                return listExecutor.GetClientListExecutor();
            }
            else if ((type & ListType.Relational) == ListType.Relational)
            {
                return listExecutor.GetRelationalListExecutor();
            }
            else if ((type & ListType.DataLink) == ListType.DataLink)
            {
                DatabaseAlias alias = DatabaseAliases[parentName] as DatabaseAlias;

                if (null == alias)
                {
                    throw new NullReferenceException("Database alias '" + parentName + "' not found.");
                }

                if (!alias.Connected)
                {
                    throw new NullReferenceException("Database alias '" + parentName + "' not connected.");
                }

                return listExecutor.GetDataLinkListExecutor(alias.Database as Torvodex.Reporting.DatabaseObjectModel.DataLink.IDataLinkDatabase);
            }
            else if ((type & ListType.BIS) == ListType.BIS)
            {
                DatabaseAlias alias = DatabaseAliases[parentName] as DatabaseAlias;

                if (null == alias)
                {
                    throw new NullReferenceException("Database alias '" + parentName + "' not found.");
                }

                if (!alias.Connected)
                {
                    throw new NullReferenceException("Database alias '" + parentName + "' not connected.");
                }

                return listExecutor.GetBISListExecutor(alias.Database as Reporting.DatabaseObjectModel.BIS.IBISDatabase);
            }

            // Reached when none of the six handled flags is set.
            throw new ArgumentException("ListModel contains invalid type of list.");
        }

        /// <summary>
        /// Builds the fixed cache path under the machine-wide application data folder and tries to
        /// create it. Creation errors are swallowed, and the return value says whether the
        /// directory exists afterwards.
        /// </summary>
        private static bool GetClientCacheDirectory(out string directory)
        {
            directory = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"Dorveren\PM\ApplicationStudio\ClientCache");

            if (!Directory.Exists(directory))
            {
                try
                {
                    Directory.CreateDirectory(directory);
                }

                catch (Exception)
                {
                    // For now ignore. If directory cannot be created directory does not exist and error will be reported later.
                }
            }

            return (Directory.Exists(directory));
        }
    }
}

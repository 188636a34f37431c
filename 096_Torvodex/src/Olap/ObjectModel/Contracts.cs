using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using AlnoLix.ObjectModel;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.DatabaseInterfaces;
using Torvodex.Reporting.OlapObjectModel;

namespace Torvodex.Olap.ObjectModel
{
    /// <summary>An object of the OLAP model with its names.</summary>
    public interface INamedObject
    {
        string UniqueName { get; }
        string DisplayName { get; }
        string Description { get; }
    }

    /// <summary>An object or collection that can be read again from its source.</summary>
    public interface IRefreshable
    {
        bool Refresh();
        event EventHandler<EventArgs> Refreshed;
    }

    public interface IOlapObject : INamedObject, IRefreshable
    {
    }

    /// <summary>A collection of OLAP objects, found by unique name.</summary>
    public interface IOlapObjects<T> : IEnumerable<T>, IRefreshable
    {
        int Count { get; }
        T this[string uniqueName] { get; }
    }

    public enum CubeType
    {
        Unknown,
        Data,
        Virtual,
        AleaCubeAccess,
        AleaDimensionAccess,
        AleaMultiDimensionAccess,
        AleaSystem
    }

    /// <summary>Kind of database behind a database alias.</summary>
    public enum DatabaseAliasType
    {
        Alea,
        AS,
        DataLink,
        MPC,
        Sap,
        TM1,
        Relational,
        BIS
    }

    public interface IDatabaseAlias : INamedObject
    {
        DatabaseAliasType Type { get; }
        bool Connected { get; }
        bool ReportLanguageDependant { get; }
        bool Login();
        bool Logout();
        /// <summary>The login settings of the current user.</summary>
        IDatabaseAliasUserSettings CurrentUserSettings { get; }
        event EventHandler<DatabaseAliasLoggingInEventArgs> LoggingIn;
        /// <summary>Raised when a login fails, with the reason.</summary>
        event EventHandler<DatabaseAliasLoggedInFailedEventArgs> LoggedInFailed;
        event EventHandler<EventArgs> Deleted;
    }

    public interface IOlapDatabaseAlias : IDatabaseAlias
    {
        ICubes Cubes { get; }
        IDatabaseAliasCapabilities Capabilities { get; }
    }

    public interface ISapDatabaseAlias : IOlapDatabaseAlias
    {
    }

    public interface IDatabaseAliases : IEnumerable<IDatabaseAlias>
    {
        int Count { get; }
        IDatabaseAlias this[string uniqueName] { get; }
        event EventHandler<DatabaseAliasEventArgs> Added;
    }

    /// <summary>What the database behind an alias supports.</summary>
    public interface IDatabaseAliasCapabilities
    {
        bool HasCalculations { get; }
        bool HasSubtotals { get; }
        bool HasExceptionRanges { get; }
        bool HasPresentation { get; }
        bool HasRanking { get; }
        bool HasKPIs { get; }
        bool CanInvertHierarchy { get; }
        bool CanSortByUniqueName { get; }
        bool CanSortByProperty { get; }
        bool HasDescendantsFlagLeaves { get; }
        bool CanFilterByUniqueName { get; }
        bool CanFilterByProperty { get; }
        bool CanFilterByCaption { get; }
        bool CanFilterByWildcard { get; }
        bool CanFilterByRegularExpression { get; }
        bool CanFilterByDate { get; }
        bool HasFilterTypeNumber { get; }
        bool HasSortingDataTypeNumber { get; }
        bool HasSortingDataTypeDate { get; }
        bool HasPropertyKEY { get; }
        bool HasPropertyNAME { get; }
        bool HasPropertyID { get; }
        bool BreakHierarchyAlwaysOn { get; }
        bool CanSupressEmptyElements { get; }
    }

    public interface ICubes : IOlapObjects<ICube>
    {
    }

    public interface ICube : IOlapObject
    {
        IDatabaseAlias Parent { get; }
        CubeType Type { get; }
        DateTime LastSchemaUpdate { get; }
        DateTime LastDataUpdate { get; }
        ObjectPermissionAccess Permission { get; }
        ICubeSettings Settings { get; }
        IDimensions Dimensions { get; }
        IDimensions Measures { get; }
        IKpis Kpis { get; }
        IKpiFolder RootKpiFolder { get; }
        bool ValidateMember(string member);
        bool IsMemberUniqueName(string memberUniqueName);
        bool GetMemberUNamefromCaption(string memberCaption, out string memberUName, out string hierarchyUName);
    }

    public interface IDimensions : IOlapObjects<IDimension>
    {
    }

    public interface IDimension : IOlapObject
    {
        ICube Parent { get; }
        IHierarchies Hierarchies { get; }
        ISets Sets { get; }
    }

    public interface IHierarchies : IOlapObjects<IHierarchy>
    {
        /// <summary>The hierarchy at that position; null outside the collection.</summary>
        IHierarchy this[int index] { get; }
    }

    /// <summary>What the previews show the members of: a hierarchy of a dimension.</summary>
    public interface IHierarchyBase : IOlapObject
    {
    }

    public interface IHierarchy : IHierarchyBase
    {
        IDimension Parent { get; }
        ILevels Levels { get; }
        ISets Sets { get; }
        ICalculations Calculations { get; }
    }

    public interface IHierarchyFolder : INamedObject
    {
        IHierarchies Hierarchies { get; }
        IHierarchyFolders Folders { get; }
    }

    public interface IHierarchyFolders : IOlapObjects<IHierarchyFolder>
    {
    }

    /// <summary>A named set of a dimension or hierarchy.</summary>
    public interface ISet : INamedObject
    {
    }

    public interface ISets : IOlapObjects<ISet>
    {
    }

    /// <summary>A key performance indicator of a cube.</summary>
    public interface IKpi : INamedObject
    {
        ICube Parent { get; }
    }

    public interface IKpis : IOlapObjects<IKpi>
    {
    }

    public interface IKpiFolder : INamedObject, IRefreshable
    {
        IKpiFolder Parent { get; }
        IKpiFolders Folders { get; }
        IKpis Kpis { get; }
    }

    public interface IKpiFolders : IOlapObjects<IKpiFolder>
    {
    }

    /// <summary>A calculated member defined in the repository for a hierarchy of an alias.</summary>
    public interface ICalculation
    {
        Guid ID { get; }
        string Name { get; }
        int CreationOrder { get; }
        void Copy(XmlBuilder builder);
        void Overwrite(XmlLoader loader);
    }

    public interface ICalculations : IEnumerable<ICalculation>
    {
        int Count { get; }
        ICalculation this[int index] { get; }
        ICalculation this[Guid guid] { get; }
        ICalculation this[string name] { get; }
        CollectionPermissionAccess Permission { get; }
        bool Refresh();
        ICalculation Add(string name);
        ICalculation Add(string name, IHierarchy hierarchy);
        ICalculation Add(string name, string description, IHierarchy hierarchy);
        IList<ICalculation> Paste(XmlLoader loader, IHierarchy hierarchy);
        void Copy(XmlBuilder builder);
        event EventHandler<CalculationEventArgs> Added;
        event EventHandler<EventArgs> Refreshed;
    }

    /// <summary>A hierarchy of master data (MDM) served by a BIS provider.</summary>
    public interface IMDMHierarchy : INamedObject
    {
        bool IsDeleted { get; }
        IMDMHierarchyNodes Nodes { get; }
        IMDMHierarchyNode FindNode(string uniqueName);
    }

    public interface IMDMHierarchies : IEnumerable<IMDMHierarchy>
    {
        int Count { get; }
        IMDMHierarchy this[string uniqueName] { get; }
    }

    public interface IMDMHierarchyNode : INamedObject
    {
        IMDMHierarchyNodes Nodes { get; }
    }

    public interface IMDMHierarchyNodes : IEnumerable<IMDMHierarchyNode>
    {
        int Count { get; }
        IMDMHierarchyNode this[string uniqueName] { get; }
    }

    /// <summary>A dimension of master data that a parameter looks its values up in.</summary>
    public interface IMDMDimension : INamedObject
    {
        IMDMHierarchies Hierarchies { get; }
    }

    /// <summary>Data type of an export-service parameter or value.</summary>
    public enum ExportServiceDataType
    {
        Text,
        Integer,
        Decimal,
        Boolean,
        Datetime,
        Hierarchy
    }

    public interface ITypedValue
    {
        ExportServiceDataType Type { get; }
        string Caption { get; }
        int IntValue { get; }
        decimal DecimalValue { get; }
        string TextValue { get; }
        bool BooleanValue { get; }
        DateTime DateTimeValue { get; }
        IMDMHierarchyNode HierarchyValue { get; }
    }

    public interface ITypedValues : IEnumerable<ITypedValue>
    {
        int Count { get; }
    }

    /// <summary>A value of an export-service parameter: one value, a range or a list.</summary>
    public interface IParameterValue : ITypedValue
    {
        IExportServiceParameter Parameter { get; }
        bool IsRange { get; }
        bool IsList { get; }
        ITypedValue MinimumValue { get; }
        ITypedValue MaximumValue { get; }
        ITypedValues Values { get; }
    }

    /// <summary>A named predefined value (shortcut) of a parameter.</summary>
    public interface IShortcut : ITypedValue
    {
        string UniqueName { get; }
        string Description { get; }
    }

    public interface IExportServiceParameter : INamedObject
    {
        ExportServiceDataType Type { get; }
        bool HasShortcutValue { get; }
        bool HasRangeValue { get; }
        bool HasListValue { get; }
        IParameterValue Value { get; }
    }

    public interface IExportServiceParameters : IEnumerable<IExportServiceParameter>
    {
        int Count { get; }
        IExportServiceParameter this[string uniqueName] { get; }
    }

    public interface IOutputColumns : IEnumerable<string>
    {
        int Count { get; }
    }

    /// <summary>A BIS export service: parameters in, output columns out.</summary>
    public interface IExportService : INamedObject, IRefreshable
    {
        bool IsDeleted { get; }
        bool IsValid { get; }
        IExportServiceGroup Parent { get; }
        IOutputColumns Columns { get; }
        IExportServiceParameters Parameters { get; }
        ILists Lists { get; }
    }

    public interface IExportServiceGroup : INamedObject
    {
        IDatabaseAlias Alias { get; }
        IExportServiceGroups Groups { get; }
    }

    public interface IExportServiceGroups : IEnumerable<IExportServiceGroup>
    {
        int Count { get; }
        IExportServiceGroup this[string name] { get; }
    }

    /// <summary>A list of the project (a named selection of members) with its context object.</summary>
    public interface IList
    {
        Guid ID { get; }
        string UniqueName { get; }
        Torvodex.List.ListType Type { get; }
        IContextObject ContextObject { get; }
        /// <summary>The list's definition; null where the list holds none.</summary>
        Torvodex.List.Executor.ListObjectModel.ListModel Model { get; }
        /// <summary>The columns the list's definition names.</summary>
        IEnumerable<Torvodex.List.Executor.ListObjectModel.TypedString> Columns { get; }
        IListDataReader Calculate(bool withData);
        /// <summary>Writes the list's changes to the repository.</summary>
        bool Update();
        /// <summary>Reads the list again from the repository, dropping its changes.</summary>
        bool Refresh();
        event EventHandler<EventArgs> Updated;
        event EventHandler<EventArgs> Refreshed;
    }

    /// <summary>A list of the project (not of one report).</summary>
    public interface IGlobalList : IList
    {
    }

    /// <summary>A point of view: the global list whose member a point-of-view folder's reports start with.</summary>
    public interface IPointOfView
    {
        IGlobalList List { get; }
    }

    /// <summary>A list read from a relational database.</summary>
    public interface IRelationalList : IList
    {
    }

    /// <summary>A list read through a data link.</summary>
    public interface IDataLinkList : IList
    {
    }

    public interface ILists : IEnumerable
    {
        int Count { get; }
        IList this[Guid id] { get; }
        IList this[string uniqueName] { get; }
    }

    public interface IStringHierarchyCollection : IEnumerable
    {
        int Count { get; }
        IStringHierarchy this[string uniqueName] { get; }
    }

    /// <summary>A string hierarchy defined in the project (members made of project strings).</summary>
    public interface IStringHierarchy : INamedObject, IRefreshable
    {
        Guid ID { get; }
        IStringHierarchyMemberCollection StringMembers { get; }
        ILists Lists { get; }
        bool Update();
        bool Delete();
        void Copy(XmlBuilder builder);
        void Overwrite(XmlLoader loader, bool skipName);
    }

    public interface IStringHierarchyMember
    {
        Guid ID { get; }
        string Name { get; }
        IStringHierarchy StringHierarchy { get; }
        IStringHierarchyMemberCollection StringMembers { get; }
        bool Delete();
        void Copy(XmlBuilder builder);
        void Overwrite(XmlLoader loader);
    }

    public interface IStringHierarchyMemberCollection : IEnumerable
    {
        int Count { get; }
        IStringHierarchyMember this[int index] { get; }
        IStringHierarchyMember this[Guid guid] { get; }
        ICollection SortedByPosition { get; }
        bool Refresh();
        void Copy(XmlBuilder builder);
        void Paste(XmlLoader loader);
    }

    /// <summary>The OLAP subsystem of a project.</summary>
    public interface IOlapSubSystem : ISubSystem, IContextObjects, IDisposable
    {
        string Name { get; }
        string Description { get; }
        IProject Parent { get; }
        IDatabaseAliases DatabaseAliases { get; }
        IDatabaseProviders Providers { get; }
        IDatabaseProviderTypes ProviderTypes { get; }
        ILists Lists { get; }
        ILists VariableLists { get; }
        IStringHierarchyCollection StringHierarchies { get; }
        void ClearCache(IDatabaseAlias alias, bool onlyVolatile);
        object GetService(Type serviceType);
        /// <summary>The client cache of member data read from the OLAP servers.</summary>
        Torvodex.Reporting.OlapObjectModel.ClientCache.Cache ClientCache { get; }
    }

    /// <summary>The settings and bridges a host hands to the OLAP subsystem.</summary>
    public interface IOlapSubSystemCallback : ISubSystemCallback
    {
        int DatabaseCacheSize { get; }
        int MaximumListMemberCount { get; }
        bool OlapServerDoNotDeleteOnZero { get; }
        Torvodex.List.Executor.IListExecutorCallback ListExecutorCallback { get; }
        IDatabaseDriverBridge DatabaseDriverBridge { get; }
        bool IsAliasSupported(DatabaseAliasType type, ProviderDriver driver);
        bool IsListSupported(Torvodex.List.ListType type);
        bool ClientCacheEnabled { get; }
        event EventHandler<SettingChangedEventArgs> SettingChanged;
    }

    /// <summary>Finds the executors and hierarchies that lists are calculated with.</summary>
    public interface IListCalculationService
    {
        Torvodex.List.Executor.IListExecutor GetListExecutor(Torvodex.List.ListType type, string parentName);
        IHierarchy GetHierarchy(Torvodex.List.Executor.ListObjectModel.ServerListModel model);
    }
}

namespace Torvodex.List
{
    /// <summary>Kind and scope of a list (flags).</summary>
    [Flags]
    public enum ListType
    {
        None = 0,
        Server = 1,
        String = 2,
        Client = 4,
        Relational = 8,
        DataLink = 16,
        BIS = 32,
        Global = 256,
        Local = 512,
        Report = 1024,
        // The names the onVision panes test list kinds by.
        ClientList = Client,
        RelationalList = Relational,
        DatalinkList = DataLink,
        GlobalList = Global,
        LocalList = Local
    }
}

/*
 * Supplies one virtual creation method per tree type, and each method only calls that type's
 * constructor with the arguments it received and returns the result. Four signatures recur. Item
 * types receive their owning DataCollectionBase and a ReadOnly flag, and collection types receive
 * an owning DataObjectBase and the flag. History entries receive a DataObjectBase parent with no
 * flag, and history collections receive no arguments at all. The methods share no state, keep no
 * cache and never call one another, so they can run in any order and each call yields a separate
 * object. Members follow the alphabetical order of the created type, which often places a family's
 * collection factory far from its item factory.
 */
using System;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Class factory of the project level: creates every class of the tree. Derive from it to
    /// make the tree create derived classes.
    /// </summary>
    public class ClassFactoryProject
    {
        protected internal ClassFactoryProject() {}

        /// <summary>
        /// Alea item factory: Parent is the owning collection and ReadOnly is handed on untouched.
        /// Nothing is cached, so two calls with the same collection return two separate Alea
        /// objects.
        /// </summary>
        protected internal virtual Alea CreateAlea(DataCollectionBase Parent, bool ReadOnly)
        {
            return new Alea(Parent, ReadOnly);
        }

        protected internal virtual AleaHistories CreateAleaHistories()
        {
            return new AleaHistories();
        }

        protected internal virtual AleaHistory CreateAleaHistory(DataObjectBase Parent)
        {
            return new AleaHistory(Parent);
        }

        /// <summary>
        /// Creates an AleaPreferredRole for the given collection. With the history collection,
        /// history entry and collection factories after it, this forms the usual four-member group.
        /// Overriding one of the four leaves the other three returning their base types.
        /// </summary>
        protected internal virtual AleaPreferredRole CreateAleaPreferredRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new AleaPreferredRole(Parent, ReadOnly);
        }

        protected internal virtual AleaPreferredRoleHistories CreateAleaPreferredRoleHistories()
        {
            return new AleaPreferredRoleHistories();
        }

        protected internal virtual AleaPreferredRoleHistory CreateAleaPreferredRoleHistory(DataObjectBase Parent)
        {
            return new AleaPreferredRoleHistory(Parent);
        }

        protected internal virtual AleaPreferredRoles CreateAleaPreferredRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new AleaPreferredRoles(Parent, ReadOnly);
        }

        /// <summary>
        /// Item factory for AleaRegisterredRolePermission. Parent is not checked here, so a null
        /// collection reaches the constructor as received and that constructor alone decides what
        /// happens with it.
        /// </summary>
        protected internal virtual AleaRegisterredRolePermission CreateAleaRegisterredRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new AleaRegisterredRolePermission(Parent, ReadOnly);
        }

        protected internal virtual AleaRegisterredRolePermissionHistories CreateAleaRegisterredRolePermissionHistories()
        {
            return new AleaRegisterredRolePermissionHistories();
        }

        protected internal virtual AleaRegisterredRolePermissionHistory CreateAleaRegisterredRolePermissionHistory(DataObjectBase Parent)
        {
            return new AleaRegisterredRolePermissionHistory(Parent);
        }

        /// <summary>
        /// AleaRole items come from here. The history pair and the AleaRoles collection appear
        /// further down, after the role's AuthorizationObject, Permission and Setting factories,
        /// because members follow the alphabetical order of the type names.
        /// </summary>
        protected internal virtual AleaRole CreateAleaRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new AleaRole(Parent, ReadOnly);
        }

        /// <summary>
        /// AleaRoleAuthorizationObject item, history collection, history entry and collection are
        /// made by this method and the three after it. An override must still return an
        /// AleaRoleAuthorizationObject, so a replacement type has to derive from it.
        /// </summary>
        protected internal virtual AleaRoleAuthorizationObject CreateAleaRoleAuthorizationObject(DataCollectionBase Parent, bool ReadOnly)
        {
            return new AleaRoleAuthorizationObject(Parent, ReadOnly);
        }

        protected internal virtual AleaRoleAuthorizationObjectHistories CreateAleaRoleAuthorizationObjectHistories()
        {
            return new AleaRoleAuthorizationObjectHistories();
        }

        protected internal virtual AleaRoleAuthorizationObjectHistory CreateAleaRoleAuthorizationObjectHistory(DataObjectBase Parent)
        {
            return new AleaRoleAuthorizationObjectHistory(Parent);
        }

        protected internal virtual AleaRoleAuthorizationObjects CreateAleaRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            return new AleaRoleAuthorizationObjects(Parent, ReadOnly);
        }

        protected internal virtual AleaRoleHistories CreateAleaRoleHistories()
        {
            return new AleaRoleHistories();
        }

        protected internal virtual AleaRoleHistory CreateAleaRoleHistory(DataObjectBase Parent)
        {
            return new AleaRoleHistory(Parent);
        }

        /// <summary>
        /// AleaRolePermission item factory, paired with the AleaRolePermissions collection factory
        /// right after it. The two parents differ in type: a DataCollectionBase for the item and a
        /// DataObjectBase for the collection.
        /// </summary>
        protected internal virtual AleaRolePermission CreateAleaRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new AleaRolePermission(Parent, ReadOnly);
        }

        protected internal virtual AleaRolePermissions CreateAleaRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new AleaRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// Creates an AleaRoleSetting. Its history entry factory takes a parent object but no
        /// ReadOnly, and its history collection factory takes nothing, so neither of those two is
        /// given a read-only value at creation.
        /// </summary>
        protected internal virtual AleaRoleSetting CreateAleaRoleSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new AleaRoleSetting(Parent, ReadOnly);
        }

        protected internal virtual AleaRoleSettingHistories CreateAleaRoleSettingHistories()
        {
            return new AleaRoleSettingHistories();
        }

        protected internal virtual AleaRoleSettingHistory CreateAleaRoleSettingHistory(DataObjectBase Parent)
        {
            return new AleaRoleSettingHistory(Parent);
        }

        protected internal virtual AleaRoles CreateAleaRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new AleaRoles(Parent, ReadOnly);
        }

        /// <summary>
        /// Returns a new AleaUserPermission for the given collection. For example,
        /// CreateAleaUserPermission(perms, true) constructs it with ReadOnly true, and the factory
        /// neither reads nor alters that flag.
        /// </summary>
        protected internal virtual AleaUserPermission CreateAleaUserPermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new AleaUserPermission(Parent, ReadOnly);
        }

        protected internal virtual AleaUserPermissionHistories CreateAleaUserPermissionHistories()
        {
            return new AleaUserPermissionHistories();
        }

        protected internal virtual AleaUserPermissionHistory CreateAleaUserPermissionHistory(DataObjectBase Parent)
        {
            return new AleaUserPermissionHistory(Parent);
        }

        protected internal virtual AleaUserPermissions CreateAleaUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new AleaUserPermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// AleaUserSetting item factory, with the AleaUserSettings collection factory after it.
        /// Both are protected internal, so code outside this assembly reaches them only through a
        /// class that derives from this factory.
        /// </summary>
        protected internal virtual AleaUserSetting CreateAleaUserSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new AleaUserSetting(Parent, ReadOnly);
        }

        protected internal virtual AleaUserSettings CreateAleaUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new AleaUserSettings(Parent, ReadOnly);
        }

        /// <summary>
        /// Collection factory for Alea items, placed here by alphabetical order. Its parent is the
        /// owning DataObjectBase, the mirror image of CreateAlea, whose parent is a collection.
        /// </summary>
        protected internal virtual Aleas CreateAleas(DataObjectBase Parent, bool ReadOnly)
        {
            return new Aleas(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationAccountProperty item factory, with its collection
        /// ApplicationAccountPropertys, spelled as the type is named. Each call constructs directly
        /// with new, so any reuse of existing instances would have to come from an override.
        /// </summary>
        protected internal virtual ApplicationAccountProperty CreateApplicationAccountProperty(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationAccountProperty(Parent, ReadOnly);
        }

        protected internal virtual ApplicationAccountPropertys CreateApplicationAccountPropertys(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationAccountPropertys(Parent, ReadOnly);
        }

        /// <summary>
        /// Creates ApplicationActivityLog entries. The ApplicationActivityLogs collection factory
        /// follows, and each of the two methods receives its own ReadOnly argument from its caller;
        /// neither method forwards it to the other.
        /// </summary>
        protected internal virtual ApplicationActivityLog CreateApplicationActivityLog(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationActivityLog(Parent, ReadOnly);
        }

        protected internal virtual ApplicationActivityLogs CreateApplicationActivityLogs(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationActivityLogs(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationBookingAccounting group: the item, history collection, history entry and
        /// collection factories follow in that order. Only the item and the collection take a
        /// ReadOnly argument.
        /// </summary>
        protected internal virtual ApplicationBookingAccounting CreateApplicationBookingAccounting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingAccounting(Parent, ReadOnly);
        }

        protected internal virtual ApplicationBookingAccountingHistories CreateApplicationBookingAccountingHistories()
        {
            return new ApplicationBookingAccountingHistories();
        }

        protected internal virtual ApplicationBookingAccountingHistory CreateApplicationBookingAccountingHistory(DataObjectBase Parent)
        {
            return new ApplicationBookingAccountingHistory(Parent);
        }

        protected internal virtual ApplicationBookingAccountings CreateApplicationBookingAccountings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingAccountings(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationBookingData item factory, with ApplicationBookingDatas after it. The body is
        /// a single constructor call without try or catch, so any exception raised while building
        /// the object goes straight to the caller.
        /// </summary>
        protected internal virtual ApplicationBookingData CreateApplicationBookingData(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingData(Parent, ReadOnly);
        }

        protected internal virtual ApplicationBookingDatas CreateApplicationBookingDatas(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingDatas(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationBookingLock group of item, history collection, history entry and collection.
        /// Each member is virtual on its own, so a derived factory can replace the history types
        /// and keep the base item type.
        /// </summary>
        protected internal virtual ApplicationBookingLock CreateApplicationBookingLock(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingLock(Parent, ReadOnly);
        }

        protected internal virtual ApplicationBookingLockHistories CreateApplicationBookingLockHistories()
        {
            return new ApplicationBookingLockHistories();
        }

        protected internal virtual ApplicationBookingLockHistory CreateApplicationBookingLockHistory(DataObjectBase Parent)
        {
            return new ApplicationBookingLockHistory(Parent);
        }

        protected internal virtual ApplicationBookingLocks CreateApplicationBookingLocks(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingLocks(Parent, ReadOnly);
        }

        /// <summary>
        /// Creates an ApplicationBookingModule. The related history collection factory gets no
        /// parent, so whatever links a module to its histories happens outside these factory
        /// methods.
        /// </summary>
        protected internal virtual ApplicationBookingModule CreateApplicationBookingModule(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingModule(Parent, ReadOnly);
        }

        protected internal virtual ApplicationBookingModuleHistories CreateApplicationBookingModuleHistories()
        {
            return new ApplicationBookingModuleHistories();
        }

        protected internal virtual ApplicationBookingModuleHistory CreateApplicationBookingModuleHistory(DataObjectBase Parent)
        {
            return new ApplicationBookingModuleHistory(Parent);
        }

        protected internal virtual ApplicationBookingModules CreateApplicationBookingModules(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingModules(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationBookingStore item factory. Its collection factory,
        /// CreateApplicationBookingStores, comes only after all the ApplicationBookingStore...
        /// subtypes because the names sort that way, so the pair sits far apart in this class.
        /// </summary>
        protected internal virtual ApplicationBookingStore CreateApplicationBookingStore(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStore(Parent, ReadOnly);
        }

        /// <summary>
        /// Creates ApplicationBookingStoreAlias items. The collection factory keeps the type's own
        /// spelling, ApplicationBookingStoreAliass, so a search for the plural must use that exact
        /// name.
        /// </summary>
        protected internal virtual ApplicationBookingStoreAlias CreateApplicationBookingStoreAlias(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStoreAlias(Parent, ReadOnly);
        }

        protected internal virtual ApplicationBookingStoreAliasHistories CreateApplicationBookingStoreAliasHistories()
        {
            return new ApplicationBookingStoreAliasHistories();
        }

        protected internal virtual ApplicationBookingStoreAliasHistory CreateApplicationBookingStoreAliasHistory(DataObjectBase Parent)
        {
            return new ApplicationBookingStoreAliasHistory(Parent);
        }

        protected internal virtual ApplicationBookingStoreAliass CreateApplicationBookingStoreAliass(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStoreAliass(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationBookingStorePreferredRole item, followed by its history collection and
        /// history entry factories. The entry receives its parent as DataObjectBase, the same base
        /// type that the collection factories use.
        /// </summary>
        protected internal virtual ApplicationBookingStorePreferredRole CreateApplicationBookingStorePreferredRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStorePreferredRole(Parent, ReadOnly);
        }

        protected internal virtual ApplicationBookingStorePreferredRoleHistories CreateApplicationBookingStorePreferredRoleHistories()
        {
            return new ApplicationBookingStorePreferredRoleHistories();
        }

        protected internal virtual ApplicationBookingStorePreferredRoleHistory CreateApplicationBookingStorePreferredRoleHistory(DataObjectBase Parent)
        {
            return new ApplicationBookingStorePreferredRoleHistory(Parent);
        }

        /// <summary>
        /// Builds ApplicationBookingStoreRegisterredRolePermission objects for a collection parent.
        /// The three factories after it cover the histories, a history entry and the collection,
        /// and each returns a new object on every call.
        /// </summary>
        protected internal virtual ApplicationBookingStoreRegisterredRolePermission CreateApplicationBookingStoreRegisterredRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStoreRegisterredRolePermission(Parent, ReadOnly);
        }

        protected internal virtual ApplicationBookingStoreRegisterredRolePermissionHistories CreateApplicationBookingStoreRegisterredRolePermissionHistories()
        {
            return new ApplicationBookingStoreRegisterredRolePermissionHistories();
        }

        protected internal virtual ApplicationBookingStoreRegisterredRolePermissionHistory CreateApplicationBookingStoreRegisterredRolePermissionHistory(DataObjectBase Parent)
        {
            return new ApplicationBookingStoreRegisterredRolePermissionHistory(Parent);
        }

        protected internal virtual ApplicationBookingStoreRegisterredRolePermissions CreateApplicationBookingStoreRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStoreRegisterredRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationBookingStoreRole item. The AuthorizationObject group, the role's own history
        /// pair, and the Permission and Setting groups all sort between this method and the
        /// ApplicationBookingStoreRoles collection factory.
        /// </summary>
        protected internal virtual ApplicationBookingStoreRole CreateApplicationBookingStoreRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStoreRole(Parent, ReadOnly);
        }

        /// <summary>
        /// Item factory for ApplicationBookingStoreRoleAuthorizationObject. This method neither
        /// checks Parent nor records it, so the argument goes to the constructor exactly as given.
        /// </summary>
        protected internal virtual ApplicationBookingStoreRoleAuthorizationObject CreateApplicationBookingStoreRoleAuthorizationObject(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStoreRoleAuthorizationObject(Parent, ReadOnly);
        }

        protected internal virtual ApplicationBookingStoreRoleAuthorizationObjectHistories CreateApplicationBookingStoreRoleAuthorizationObjectHistories()
        {
            return new ApplicationBookingStoreRoleAuthorizationObjectHistories();
        }

        protected internal virtual ApplicationBookingStoreRoleAuthorizationObjectHistory CreateApplicationBookingStoreRoleAuthorizationObjectHistory(DataObjectBase Parent)
        {
            return new ApplicationBookingStoreRoleAuthorizationObjectHistory(Parent);
        }

        protected internal virtual ApplicationBookingStoreRoleAuthorizationObjects CreateApplicationBookingStoreRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStoreRoleAuthorizationObjects(Parent, ReadOnly);
        }

        protected internal virtual ApplicationBookingStoreRoleHistories CreateApplicationBookingStoreRoleHistories()
        {
            return new ApplicationBookingStoreRoleHistories();
        }

        protected internal virtual ApplicationBookingStoreRoleHistory CreateApplicationBookingStoreRoleHistory(DataObjectBase Parent)
        {
            return new ApplicationBookingStoreRoleHistory(Parent);
        }

        /// <summary>
        /// ApplicationBookingStoreRolePermission group of four. For example,
        /// CreateApplicationBookingStoreRolePermissions(owner, false) returns a new collection
        /// built with owner as Parent and ReadOnly false.
        /// </summary>
        protected internal virtual ApplicationBookingStoreRolePermission CreateApplicationBookingStoreRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStoreRolePermission(Parent, ReadOnly);
        }

        protected internal virtual ApplicationBookingStoreRolePermissionHistories CreateApplicationBookingStoreRolePermissionHistories()
        {
            return new ApplicationBookingStoreRolePermissionHistories();
        }

        protected internal virtual ApplicationBookingStoreRolePermissionHistory CreateApplicationBookingStoreRolePermissionHistory(DataObjectBase Parent)
        {
            return new ApplicationBookingStoreRolePermissionHistory(Parent);
        }

        protected internal virtual ApplicationBookingStoreRolePermissions CreateApplicationBookingStoreRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStoreRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// Creates ApplicationBookingStoreRoleSetting objects. The method is virtual and its body
        /// only constructs, so a derived factory can return a subclass instance and every call
        /// routed through this method then receives it.
        /// </summary>
        protected internal virtual ApplicationBookingStoreRoleSetting CreateApplicationBookingStoreRoleSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStoreRoleSetting(Parent, ReadOnly);
        }

        protected internal virtual ApplicationBookingStoreRoleSettingHistories CreateApplicationBookingStoreRoleSettingHistories()
        {
            return new ApplicationBookingStoreRoleSettingHistories();
        }

        protected internal virtual ApplicationBookingStoreRoleSettingHistory CreateApplicationBookingStoreRoleSettingHistory(DataObjectBase Parent)
        {
            return new ApplicationBookingStoreRoleSettingHistory(Parent);
        }

        protected internal virtual ApplicationBookingStoreRoleSettings CreateApplicationBookingStoreRoleSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStoreRoleSettings(Parent, ReadOnly);
        }

        protected internal virtual ApplicationBookingStoreRoles CreateApplicationBookingStoreRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStoreRoles(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationBookingStoreUserPermission item, history collection, history entry and
        /// collection. The factory keeps no fields, so concurrent calls share no state through the
        /// factory itself.
        /// </summary>
        protected internal virtual ApplicationBookingStoreUserPermission CreateApplicationBookingStoreUserPermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStoreUserPermission(Parent, ReadOnly);
        }

        protected internal virtual ApplicationBookingStoreUserPermissionHistories CreateApplicationBookingStoreUserPermissionHistories()
        {
            return new ApplicationBookingStoreUserPermissionHistories();
        }

        protected internal virtual ApplicationBookingStoreUserPermissionHistory CreateApplicationBookingStoreUserPermissionHistory(DataObjectBase Parent)
        {
            return new ApplicationBookingStoreUserPermissionHistory(Parent);
        }

        protected internal virtual ApplicationBookingStoreUserPermissions CreateApplicationBookingStoreUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStoreUserPermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationBookingStoreUserSetting group, with the same four shapes as the
        /// user-permission group above. ReadOnly appears only where an item or a collection is
        /// created.
        /// </summary>
        protected internal virtual ApplicationBookingStoreUserSetting CreateApplicationBookingStoreUserSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStoreUserSetting(Parent, ReadOnly);
        }

        protected internal virtual ApplicationBookingStoreUserSettingHistories CreateApplicationBookingStoreUserSettingHistories()
        {
            return new ApplicationBookingStoreUserSettingHistories();
        }

        protected internal virtual ApplicationBookingStoreUserSettingHistory CreateApplicationBookingStoreUserSettingHistory(DataObjectBase Parent)
        {
            return new ApplicationBookingStoreUserSettingHistory(Parent);
        }

        protected internal virtual ApplicationBookingStoreUserSettings CreateApplicationBookingStoreUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStoreUserSettings(Parent, ReadOnly);
        }

        protected internal virtual ApplicationBookingStores CreateApplicationBookingStores(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingStores(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationBookingType item factory, with the ApplicationBookingTypes collection factory
        /// after it. Both take ReadOnly and pass it as the second constructor argument, after
        /// Parent.
        /// </summary>
        protected internal virtual ApplicationBookingType CreateApplicationBookingType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingType(Parent, ReadOnly);
        }

        protected internal virtual ApplicationBookingTypes CreateApplicationBookingTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationBookingTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// Creates ApplicationParticipation items. Its history collection and history entry
        /// factories come after the Change and Equity factories, because alphabetical order places
        /// those subtypes first.
        /// </summary>
        protected internal virtual ApplicationParticipation CreateApplicationParticipation(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationParticipation(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationParticipationChange item factory with the standard collection parent and
        /// ReadOnly arguments. It is the only member of this class that creates this type, so
        /// overriding it covers every creation made through this factory.
        /// </summary>
        protected internal virtual ApplicationParticipationChange CreateApplicationParticipationChange(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationParticipationChange(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationParticipationEquity is likewise made by a single item factory here. That
        /// makes this method the one member to override to substitute a derived equity type.
        /// </summary>
        protected internal virtual ApplicationParticipationEquity CreateApplicationParticipationEquity(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationParticipationEquity(Parent, ReadOnly);
        }

        protected internal virtual ApplicationParticipationHistories CreateApplicationParticipationHistories()
        {
            return new ApplicationParticipationHistories();
        }

        protected internal virtual ApplicationParticipationHistory CreateApplicationParticipationHistory(DataObjectBase Parent)
        {
            return new ApplicationParticipationHistory(Parent);
        }

        /// <summary>
        /// ApplicationParticipationReserve item, followed by its history collection and history
        /// entry. The entry factory takes a DataObjectBase parent, while the item factory takes a
        /// DataCollectionBase.
        /// </summary>
        protected internal virtual ApplicationParticipationReserve CreateApplicationParticipationReserve(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationParticipationReserve(Parent, ReadOnly);
        }

        protected internal virtual ApplicationParticipationReserveHistories CreateApplicationParticipationReserveHistories()
        {
            return new ApplicationParticipationReserveHistories();
        }

        protected internal virtual ApplicationParticipationReserveHistory CreateApplicationParticipationReserveHistory(DataObjectBase Parent)
        {
            return new ApplicationParticipationReserveHistory(Parent);
        }

        /// <summary>
        /// ApplicationPlanning item. Its histories come after the ApplicationPlanningDefinition
        /// group, and its collection, ApplicationPlannings, comes after every
        /// ApplicationPlanning... subtype, following the alphabetical order of the created types.
        /// </summary>
        protected internal virtual ApplicationPlanning CreateApplicationPlanning(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanning(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationPlanningActivityLog item factory, with the ApplicationPlanningActivityLogs
        /// collection factory after it. Both arguments reach the constructors in the order Parent,
        /// ReadOnly, and no default values are supplied here.
        /// </summary>
        protected internal virtual ApplicationPlanningActivityLog CreateApplicationPlanningActivityLog(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningActivityLog(Parent, ReadOnly);
        }

        protected internal virtual ApplicationPlanningActivityLogs CreateApplicationPlanningActivityLogs(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningActivityLogs(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationPlanningDefinition group of four. A derived factory that overrides only
        /// CreateApplicationPlanningDefinition still gets base ApplicationPlanningDefinitions
        /// collections from the collection factory it left alone.
        /// </summary>
        protected internal virtual ApplicationPlanningDefinition CreateApplicationPlanningDefinition(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningDefinition(Parent, ReadOnly);
        }

        protected internal virtual ApplicationPlanningDefinitionHistories CreateApplicationPlanningDefinitionHistories()
        {
            return new ApplicationPlanningDefinitionHistories();
        }

        protected internal virtual ApplicationPlanningDefinitionHistory CreateApplicationPlanningDefinitionHistory(DataObjectBase Parent)
        {
            return new ApplicationPlanningDefinitionHistory(Parent);
        }

        protected internal virtual ApplicationPlanningDefinitions CreateApplicationPlanningDefinitions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningDefinitions(Parent, ReadOnly);
        }

        protected internal virtual ApplicationPlanningHistories CreateApplicationPlanningHistories()
        {
            return new ApplicationPlanningHistories();
        }

        protected internal virtual ApplicationPlanningHistory CreateApplicationPlanningHistory(DataObjectBase Parent)
        {
            return new ApplicationPlanningHistory(Parent);
        }

        /// <summary>
        /// Creates an ApplicationPlanningPreferredRole. The history collection factory after it has
        /// no parameters, like every history-collection factory in this class.
        /// </summary>
        protected internal virtual ApplicationPlanningPreferredRole CreateApplicationPlanningPreferredRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningPreferredRole(Parent, ReadOnly);
        }

        protected internal virtual ApplicationPlanningPreferredRoleHistories CreateApplicationPlanningPreferredRoleHistories()
        {
            return new ApplicationPlanningPreferredRoleHistories();
        }

        protected internal virtual ApplicationPlanningPreferredRoleHistory CreateApplicationPlanningPreferredRoleHistory(DataObjectBase Parent)
        {
            return new ApplicationPlanningPreferredRoleHistory(Parent);
        }

        protected internal virtual ApplicationPlanningPreferredRoles CreateApplicationPlanningPreferredRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningPreferredRoles(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationPlanningRegisterredRolePermission item, history collection, history entry and
        /// collection. The spelling Registerred is part of the type and method names, so an
        /// override must use it exactly to match these virtual members.
        /// </summary>
        protected internal virtual ApplicationPlanningRegisterredRolePermission CreateApplicationPlanningRegisterredRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningRegisterredRolePermission(Parent, ReadOnly);
        }

        protected internal virtual ApplicationPlanningRegisterredRolePermissionHistories CreateApplicationPlanningRegisterredRolePermissionHistories()
        {
            return new ApplicationPlanningRegisterredRolePermissionHistories();
        }

        protected internal virtual ApplicationPlanningRegisterredRolePermissionHistory CreateApplicationPlanningRegisterredRolePermissionHistory(DataObjectBase Parent)
        {
            return new ApplicationPlanningRegisterredRolePermissionHistory(Parent);
        }

        protected internal virtual ApplicationPlanningRegisterredRolePermissions CreateApplicationPlanningRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningRegisterredRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationPlanningRole item. The ApplicationPlanningRoles collection factory appears
        /// after the role's AuthorizationObject, Permission and Setting groups, and it takes an
        /// owning DataObjectBase and a ReadOnly flag.
        /// </summary>
        protected internal virtual ApplicationPlanningRole CreateApplicationPlanningRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningRole(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationPlanningRoleAuthorizationObject item, with its history collection and history
        /// entry factories. Each call allocates a new object, so any need for the same instance
        /// across calls must be met by the caller.
        /// </summary>
        protected internal virtual ApplicationPlanningRoleAuthorizationObject CreateApplicationPlanningRoleAuthorizationObject(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningRoleAuthorizationObject(Parent, ReadOnly);
        }

        protected internal virtual ApplicationPlanningRoleAuthorizationObjectHistories CreateApplicationPlanningRoleAuthorizationObjectHistories()
        {
            return new ApplicationPlanningRoleAuthorizationObjectHistories();
        }

        protected internal virtual ApplicationPlanningRoleAuthorizationObjectHistory CreateApplicationPlanningRoleAuthorizationObjectHistory(DataObjectBase Parent)
        {
            return new ApplicationPlanningRoleAuthorizationObjectHistory(Parent);
        }

        /// <summary>
        /// ApplicationPlanningRolePermission group. CreateApplicationPlanningRolePermission(list,
        /// true) and CreateApplicationPlanningRolePermissions(owner, true) both forward true
        /// unchanged, the first with a collection parent and the second with an object parent.
        /// </summary>
        protected internal virtual ApplicationPlanningRolePermission CreateApplicationPlanningRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningRolePermission(Parent, ReadOnly);
        }

        protected internal virtual ApplicationPlanningRolePermissionHistories CreateApplicationPlanningRolePermissionHistories()
        {
            return new ApplicationPlanningRolePermissionHistories();
        }

        protected internal virtual ApplicationPlanningRolePermissionHistory CreateApplicationPlanningRolePermissionHistory(DataObjectBase Parent)
        {
            return new ApplicationPlanningRolePermissionHistory(Parent);
        }

        protected internal virtual ApplicationPlanningRolePermissions CreateApplicationPlanningRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// Creates ApplicationPlanningRoleSetting items; its histories and collection follow. The
        /// return types are the concrete classes rather than a common base, so callers need no cast
        /// to reach type-specific members.
        /// </summary>
        protected internal virtual ApplicationPlanningRoleSetting CreateApplicationPlanningRoleSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningRoleSetting(Parent, ReadOnly);
        }

        protected internal virtual ApplicationPlanningRoleSettingHistories CreateApplicationPlanningRoleSettingHistories()
        {
            return new ApplicationPlanningRoleSettingHistories();
        }

        protected internal virtual ApplicationPlanningRoleSettingHistory CreateApplicationPlanningRoleSettingHistory(DataObjectBase Parent)
        {
            return new ApplicationPlanningRoleSettingHistory(Parent);
        }

        protected internal virtual ApplicationPlanningRoleSettings CreateApplicationPlanningRoleSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningRoleSettings(Parent, ReadOnly);
        }

        protected internal virtual ApplicationPlanningRoles CreateApplicationPlanningRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningRoles(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationPlanningUserPermission group of four. Nothing in these methods depends on an
        /// earlier call, so they can be called in any order.
        /// </summary>
        protected internal virtual ApplicationPlanningUserPermission CreateApplicationPlanningUserPermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningUserPermission(Parent, ReadOnly);
        }

        protected internal virtual ApplicationPlanningUserPermissionHistories CreateApplicationPlanningUserPermissionHistories()
        {
            return new ApplicationPlanningUserPermissionHistories();
        }

        protected internal virtual ApplicationPlanningUserPermissionHistory CreateApplicationPlanningUserPermissionHistory(DataObjectBase Parent)
        {
            return new ApplicationPlanningUserPermissionHistory(Parent);
        }

        protected internal virtual ApplicationPlanningUserPermissions CreateApplicationPlanningUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningUserPermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationPlanningUserSetting group. The history entry factory takes only its parent
        /// object, so no read-only value is given to a history entry when it is created.
        /// </summary>
        protected internal virtual ApplicationPlanningUserSetting CreateApplicationPlanningUserSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningUserSetting(Parent, ReadOnly);
        }

        protected internal virtual ApplicationPlanningUserSettingHistories CreateApplicationPlanningUserSettingHistories()
        {
            return new ApplicationPlanningUserSettingHistories();
        }

        protected internal virtual ApplicationPlanningUserSettingHistory CreateApplicationPlanningUserSettingHistory(DataObjectBase Parent)
        {
            return new ApplicationPlanningUserSettingHistory(Parent);
        }

        protected internal virtual ApplicationPlanningUserSettings CreateApplicationPlanningUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningUserSettings(Parent, ReadOnly);
        }

        /// <summary>
        /// Collection of ApplicationPlanning items, owned by a DataObjectBase. It closes the
        /// ApplicationPlanning block, whose item factory stands at that block's start.
        /// </summary>
        protected internal virtual ApplicationPlannings CreateApplicationPlannings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationPlannings(Parent, ReadOnly);
        }

        /// <summary>
        /// ApplicationReport item, history collection, history entry and collection in one run. No
        /// ApplicationReport... subtype sorts between them, so the four members sit together.
        /// </summary>
        protected internal virtual ApplicationReport CreateApplicationReport(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationReport(Parent, ReadOnly);
        }

        protected internal virtual ApplicationReportHistories CreateApplicationReportHistories()
        {
            return new ApplicationReportHistories();
        }

        protected internal virtual ApplicationReportHistory CreateApplicationReportHistory(DataObjectBase Parent)
        {
            return new ApplicationReportHistory(Parent);
        }

        protected internal virtual ApplicationReports CreateApplicationReports(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationReports(Parent, ReadOnly);
        }

        /// <summary>
        /// AuthorizationObject item, whose histories follow directly. The AuthorizationObjects
        /// collection factory comes after the RepositoryRole and Type groups, which share its name
        /// prefix.
        /// </summary>
        protected internal virtual AuthorizationObject CreateAuthorizationObject(DataCollectionBase Parent, bool ReadOnly)
        {
            return new AuthorizationObject(Parent, ReadOnly);
        }

        protected internal virtual AuthorizationObjectHistories CreateAuthorizationObjectHistories()
        {
            return new AuthorizationObjectHistories();
        }

        protected internal virtual AuthorizationObjectHistory CreateAuthorizationObjectHistory(DataObjectBase Parent)
        {
            return new AuthorizationObjectHistory(Parent);
        }

        /// <summary>
        /// AuthorizationObjectRepositoryRole group of four. To replace the item type, override this
        /// method; the collection factory keeps building the base collection unless it is
        /// overridden too.
        /// </summary>
        protected internal virtual AuthorizationObjectRepositoryRole CreateAuthorizationObjectRepositoryRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new AuthorizationObjectRepositoryRole(Parent, ReadOnly);
        }

        protected internal virtual AuthorizationObjectRepositoryRoleHistories CreateAuthorizationObjectRepositoryRoleHistories()
        {
            return new AuthorizationObjectRepositoryRoleHistories();
        }

        protected internal virtual AuthorizationObjectRepositoryRoleHistory CreateAuthorizationObjectRepositoryRoleHistory(DataObjectBase Parent)
        {
            return new AuthorizationObjectRepositoryRoleHistory(Parent);
        }

        protected internal virtual AuthorizationObjectRepositoryRoles CreateAuthorizationObjectRepositoryRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new AuthorizationObjectRepositoryRoles(Parent, ReadOnly);
        }

        /// <summary>
        /// AuthorizationObjectType item factory, with the AuthorizationObjectTypes collection
        /// factory after it. Each one returns the constructor's result without further work.
        /// </summary>
        protected internal virtual AuthorizationObjectType CreateAuthorizationObjectType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new AuthorizationObjectType(Parent, ReadOnly);
        }

        protected internal virtual AuthorizationObjectTypes CreateAuthorizationObjectTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new AuthorizationObjectTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// Collection factory for AuthorizationObject items. The collection is owned by the object
        /// passed as Parent and is constructed with the caller's ReadOnly flag.
        /// </summary>
        protected internal virtual AuthorizationObjects CreateAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            return new AuthorizationObjects(Parent, ReadOnly);
        }

        /// <summary>
        /// AuthorizationSettingValue group: item, history collection, history entry and collection.
        /// A subclass that overrides the history entry factory still receives the parent typed as
        /// DataObjectBase.
        /// </summary>
        protected internal virtual AuthorizationSettingValue CreateAuthorizationSettingValue(DataCollectionBase Parent, bool ReadOnly)
        {
            return new AuthorizationSettingValue(Parent, ReadOnly);
        }

        protected internal virtual AuthorizationSettingValueHistories CreateAuthorizationSettingValueHistories()
        {
            return new AuthorizationSettingValueHistories();
        }

        protected internal virtual AuthorizationSettingValueHistory CreateAuthorizationSettingValueHistory(DataObjectBase Parent)
        {
            return new AuthorizationSettingValueHistory(Parent);
        }

        protected internal virtual AuthorizationSettingValues CreateAuthorizationSettingValues(DataObjectBase Parent, bool ReadOnly)
        {
            return new AuthorizationSettingValues(Parent, ReadOnly);
        }

        /// <summary>
        /// DatabaseAuthenticationType item factory, with the DatabaseAuthenticationTypes collection
        /// factory after it. Each returns the new object directly, with no set-up after
        /// construction in this method.
        /// </summary>
        protected internal virtual DatabaseAuthenticationType CreateDatabaseAuthenticationType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new DatabaseAuthenticationType(Parent, ReadOnly);
        }

        protected internal virtual DatabaseAuthenticationTypes CreateDatabaseAuthenticationTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new DatabaseAuthenticationTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// DatabaseProvider item. The Authentication, DataType and Type groups sort between it and
        /// its own history pair, and the DatabaseProviders collection comes after them all.
        /// </summary>
        protected internal virtual DatabaseProvider CreateDatabaseProvider(DataCollectionBase Parent, bool ReadOnly)
        {
            return new DatabaseProvider(Parent, ReadOnly);
        }

        /// <summary>
        /// DatabaseProviderAuthentication group of four. Each factory is a single expression, so an
        /// override that replaces one takes full responsibility for the object it returns.
        /// </summary>
        protected internal virtual DatabaseProviderAuthentication CreateDatabaseProviderAuthentication(DataCollectionBase Parent, bool ReadOnly)
        {
            return new DatabaseProviderAuthentication(Parent, ReadOnly);
        }

        protected internal virtual DatabaseProviderAuthenticationHistories CreateDatabaseProviderAuthenticationHistories()
        {
            return new DatabaseProviderAuthenticationHistories();
        }

        protected internal virtual DatabaseProviderAuthenticationHistory CreateDatabaseProviderAuthenticationHistory(DataObjectBase Parent)
        {
            return new DatabaseProviderAuthenticationHistory(Parent);
        }

        protected internal virtual DatabaseProviderAuthentications CreateDatabaseProviderAuthentications(DataObjectBase Parent, bool ReadOnly)
        {
            return new DatabaseProviderAuthentications(Parent, ReadOnly);
        }

        /// <summary>
        /// DatabaseProviderDataType item, history collection, history entry and collection.
        /// CreateDatabaseProviderDataTypes(p, false) returns a new collection with p as Parent and
        /// ReadOnly false.
        /// </summary>
        protected internal virtual DatabaseProviderDataType CreateDatabaseProviderDataType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new DatabaseProviderDataType(Parent, ReadOnly);
        }

        protected internal virtual DatabaseProviderDataTypeHistories CreateDatabaseProviderDataTypeHistories()
        {
            return new DatabaseProviderDataTypeHistories();
        }

        protected internal virtual DatabaseProviderDataTypeHistory CreateDatabaseProviderDataTypeHistory(DataObjectBase Parent)
        {
            return new DatabaseProviderDataTypeHistory(Parent);
        }

        protected internal virtual DatabaseProviderDataTypes CreateDatabaseProviderDataTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new DatabaseProviderDataTypes(Parent, ReadOnly);
        }

        protected internal virtual DatabaseProviderHistories CreateDatabaseProviderHistories()
        {
            return new DatabaseProviderHistories();
        }

        protected internal virtual DatabaseProviderHistory CreateDatabaseProviderHistory(DataObjectBase Parent)
        {
            return new DatabaseProviderHistory(Parent);
        }

        /// <summary>
        /// DatabaseProviderType group. The declared return type is the concrete class, so an
        /// override must return a DatabaseProviderType or a class derived from it.
        /// </summary>
        protected internal virtual DatabaseProviderType CreateDatabaseProviderType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new DatabaseProviderType(Parent, ReadOnly);
        }

        protected internal virtual DatabaseProviderTypeHistories CreateDatabaseProviderTypeHistories()
        {
            return new DatabaseProviderTypeHistories();
        }

        protected internal virtual DatabaseProviderTypeHistory CreateDatabaseProviderTypeHistory(DataObjectBase Parent)
        {
            return new DatabaseProviderTypeHistory(Parent);
        }

        protected internal virtual DatabaseProviderTypes CreateDatabaseProviderTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new DatabaseProviderTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// Collection of DatabaseProvider items for the owning object. As with the other collection
        /// factories, Parent is a DataObjectBase, not a collection.
        /// </summary>
        protected internal virtual DatabaseProviders CreateDatabaseProviders(DataObjectBase Parent, bool ReadOnly)
        {
            return new DatabaseProviders(Parent, ReadOnly);
        }

        /// <summary>
        /// MetaDataType item factory, with the MetaDataTypes collection factory after it; these two
        /// make up the whole group.
        /// </summary>
        protected internal virtual MetaDataType CreateMetaDataType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new MetaDataType(Parent, ReadOnly);
        }

        protected internal virtual MetaDataTypes CreateMetaDataTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new MetaDataTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// MetaTableType item factory, with the MetaTableTypes collection factory after it. Each of
        /// the two constructors receives the ReadOnly value exactly as supplied.
        /// </summary>
        protected internal virtual MetaTableType CreateMetaTableType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new MetaTableType(Parent, ReadOnly);
        }

        protected internal virtual MetaTableTypes CreateMetaTableTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new MetaTableTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// Model item factory, at the start of the largest block in this class. The Model histories
        /// come after ModelField, and the Models collection comes after every Model... subtype, so
        /// the members of this family lie far apart.
        /// </summary>
        protected internal virtual Model CreateModel(DataCollectionBase Parent, bool ReadOnly)
        {
            return new Model(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelApplicationView group of four. Overriding only the history collection factory is
        /// possible and changes nothing else, because none of these members calls another.
        /// </summary>
        protected internal virtual ModelApplicationView CreateModelApplicationView(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelApplicationView(Parent, ReadOnly);
        }

        protected internal virtual ModelApplicationViewHistories CreateModelApplicationViewHistories()
        {
            return new ModelApplicationViewHistories();
        }

        protected internal virtual ModelApplicationViewHistory CreateModelApplicationViewHistory(DataObjectBase Parent)
        {
            return new ModelApplicationViewHistory(Parent);
        }

        protected internal virtual ModelApplicationViews CreateModelApplicationViews(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelApplicationViews(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelAttribute item, with its history factories. The ModelAttributes collection factory
        /// comes after the ModelAttributeTable and ModelAttributeTableMap factories, which sort
        /// before it.
        /// </summary>
        protected internal virtual ModelAttribute CreateModelAttribute(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelAttribute(Parent, ReadOnly);
        }

        protected internal virtual ModelAttributeHistories CreateModelAttributeHistories()
        {
            return new ModelAttributeHistories();
        }

        protected internal virtual ModelAttributeHistory CreateModelAttributeHistory(DataObjectBase Parent)
        {
            return new ModelAttributeHistory(Parent);
        }

        /// <summary>
        /// ModelAttributeTable item. Its ModelAttributeTables collection factory is placed after
        /// the map factories, and both the item and the collection take ReadOnly as the second
        /// argument.
        /// </summary>
        protected internal virtual ModelAttributeTable CreateModelAttributeTable(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelAttributeTable(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelAttributeTableMap item factory, with the ModelAttributeTableMaps collection factory
        /// after it. The item's Parent is typed as a collection and the collection's Parent as an
        /// object.
        /// </summary>
        protected internal virtual ModelAttributeTableMap CreateModelAttributeTableMap(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelAttributeTableMap(Parent, ReadOnly);
        }

        protected internal virtual ModelAttributeTableMaps CreateModelAttributeTableMaps(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelAttributeTableMaps(Parent, ReadOnly);
        }

        protected internal virtual ModelAttributeTables CreateModelAttributeTables(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelAttributeTables(Parent, ReadOnly);
        }

        protected internal virtual ModelAttributes CreateModelAttributes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelAttributes(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelCube item. The cube's history pair sits between the Dimension and Rule groups, and
        /// the ModelCubes collection factory closes the cube block.
        /// </summary>
        protected internal virtual ModelCube CreateModelCube(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelCube(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelCubeDimension group of four, and each member returns a new instance on every call.
        /// Two calls with the same Parent therefore give two distinct dimension objects.
        /// </summary>
        protected internal virtual ModelCubeDimension CreateModelCubeDimension(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelCubeDimension(Parent, ReadOnly);
        }

        protected internal virtual ModelCubeDimensionHistories CreateModelCubeDimensionHistories()
        {
            return new ModelCubeDimensionHistories();
        }

        protected internal virtual ModelCubeDimensionHistory CreateModelCubeDimensionHistory(DataObjectBase Parent)
        {
            return new ModelCubeDimensionHistory(Parent);
        }

        protected internal virtual ModelCubeDimensions CreateModelCubeDimensions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelCubeDimensions(Parent, ReadOnly);
        }

        protected internal virtual ModelCubeHistories CreateModelCubeHistories()
        {
            return new ModelCubeHistories();
        }

        protected internal virtual ModelCubeHistory CreateModelCubeHistory(DataObjectBase Parent)
        {
            return new ModelCubeHistory(Parent);
        }

        /// <summary>
        /// ModelCubeRule item, history collection, history entry and collection. A derived factory
        /// must keep each method's parameter list to override it.
        /// </summary>
        protected internal virtual ModelCubeRule CreateModelCubeRule(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelCubeRule(Parent, ReadOnly);
        }

        protected internal virtual ModelCubeRuleHistories CreateModelCubeRuleHistories()
        {
            return new ModelCubeRuleHistories();
        }

        protected internal virtual ModelCubeRuleHistory CreateModelCubeRuleHistory(DataObjectBase Parent)
        {
            return new ModelCubeRuleHistory(Parent);
        }

        protected internal virtual ModelCubeRules CreateModelCubeRules(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelCubeRules(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelCubeStep group. The item factory receives only the collection and the caller's
        /// ReadOnly, so any ordering among steps is not set in this method.
        /// </summary>
        protected internal virtual ModelCubeStep CreateModelCubeStep(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelCubeStep(Parent, ReadOnly);
        }

        protected internal virtual ModelCubeStepHistories CreateModelCubeStepHistories()
        {
            return new ModelCubeStepHistories();
        }

        protected internal virtual ModelCubeStepHistory CreateModelCubeStepHistory(DataObjectBase Parent)
        {
            return new ModelCubeStepHistory(Parent);
        }

        protected internal virtual ModelCubeSteps CreateModelCubeSteps(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelCubeSteps(Parent, ReadOnly);
        }

        protected internal virtual ModelCubes CreateModelCubes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelCubes(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelDimension item. The dimension block then lists the AttributeTable,
        /// AttributeTableStep, history, Step and Type factories before it ends with the
        /// ModelDimensions collection.
        /// </summary>
        protected internal virtual ModelDimension CreateModelDimension(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelDimension(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelDimensionAttributeTable item, with its history factories. Its collection factory
        /// comes after the AttributeTableStep group, which sorts between them.
        /// </summary>
        protected internal virtual ModelDimensionAttributeTable CreateModelDimensionAttributeTable(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelDimensionAttributeTable(Parent, ReadOnly);
        }

        protected internal virtual ModelDimensionAttributeTableHistories CreateModelDimensionAttributeTableHistories()
        {
            return new ModelDimensionAttributeTableHistories();
        }

        protected internal virtual ModelDimensionAttributeTableHistory CreateModelDimensionAttributeTableHistory(DataObjectBase Parent)
        {
            return new ModelDimensionAttributeTableHistory(Parent);
        }

        /// <summary>
        /// ModelDimensionAttributeTableStep group of four.
        /// CreateModelDimensionAttributeTableSteps(owner, true) builds the collection with owner as
        /// Parent and ReadOnly true.
        /// </summary>
        protected internal virtual ModelDimensionAttributeTableStep CreateModelDimensionAttributeTableStep(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelDimensionAttributeTableStep(Parent, ReadOnly);
        }

        protected internal virtual ModelDimensionAttributeTableStepHistories CreateModelDimensionAttributeTableStepHistories()
        {
            return new ModelDimensionAttributeTableStepHistories();
        }

        protected internal virtual ModelDimensionAttributeTableStepHistory CreateModelDimensionAttributeTableStepHistory(DataObjectBase Parent)
        {
            return new ModelDimensionAttributeTableStepHistory(Parent);
        }

        protected internal virtual ModelDimensionAttributeTableSteps CreateModelDimensionAttributeTableSteps(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelDimensionAttributeTableSteps(Parent, ReadOnly);
        }

        protected internal virtual ModelDimensionAttributeTables CreateModelDimensionAttributeTables(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelDimensionAttributeTables(Parent, ReadOnly);
        }

        protected internal virtual ModelDimensionHistories CreateModelDimensionHistories()
        {
            return new ModelDimensionHistories();
        }

        protected internal virtual ModelDimensionHistory CreateModelDimensionHistory(DataObjectBase Parent)
        {
            return new ModelDimensionHistory(Parent);
        }

        /// <summary>
        /// ModelDimensionStep item factory, with the ModelDimensionSteps collection factory after
        /// it. Like every factory here, they keep no reference to the objects they create.
        /// </summary>
        protected internal virtual ModelDimensionStep CreateModelDimensionStep(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelDimensionStep(Parent, ReadOnly);
        }

        protected internal virtual ModelDimensionSteps CreateModelDimensionSteps(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelDimensionSteps(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelDimensionType item factory, with its collection factory after it. An override may
        /// add set-up after construction, since a caller only sees the reference that is returned.
        /// </summary>
        protected internal virtual ModelDimensionType CreateModelDimensionType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelDimensionType(Parent, ReadOnly);
        }

        protected internal virtual ModelDimensionTypes CreateModelDimensionTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelDimensionTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// Collection factory for ModelDimension items. The collection is owned by the given object
        /// and built with the caller's ReadOnly flag.
        /// </summary>
        protected internal virtual ModelDimensions CreateModelDimensions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelDimensions(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelDocumentationExcel item, with its history factories. Its collection factory,
        /// CreateModelDocumentationExcels, follows the ModelDocumentationExcelStep group in the
        /// sort order.
        /// </summary>
        protected internal virtual ModelDocumentationExcel CreateModelDocumentationExcel(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelDocumentationExcel(Parent, ReadOnly);
        }

        protected internal virtual ModelDocumentationExcelHistories CreateModelDocumentationExcelHistories()
        {
            return new ModelDocumentationExcelHistories();
        }

        protected internal virtual ModelDocumentationExcelHistory CreateModelDocumentationExcelHistory(DataObjectBase Parent)
        {
            return new ModelDocumentationExcelHistory(Parent);
        }

        /// <summary>
        /// ModelDocumentationExcelStep group of four. The item and collection factories forward
        /// ReadOnly; the history entry factory takes only its parent object.
        /// </summary>
        protected internal virtual ModelDocumentationExcelStep CreateModelDocumentationExcelStep(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelDocumentationExcelStep(Parent, ReadOnly);
        }

        protected internal virtual ModelDocumentationExcelStepHistories CreateModelDocumentationExcelStepHistories()
        {
            return new ModelDocumentationExcelStepHistories();
        }

        protected internal virtual ModelDocumentationExcelStepHistory CreateModelDocumentationExcelStepHistory(DataObjectBase Parent)
        {
            return new ModelDocumentationExcelStepHistory(Parent);
        }

        protected internal virtual ModelDocumentationExcelSteps CreateModelDocumentationExcelSteps(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelDocumentationExcelSteps(Parent, ReadOnly);
        }

        protected internal virtual ModelDocumentationExcels CreateModelDocumentationExcels(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelDocumentationExcels(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelDocumentationWord group: item, history collection, history entry and collection,
        /// each constructed with new and returned unchanged.
        /// </summary>
        protected internal virtual ModelDocumentationWord CreateModelDocumentationWord(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelDocumentationWord(Parent, ReadOnly);
        }

        protected internal virtual ModelDocumentationWordHistories CreateModelDocumentationWordHistories()
        {
            return new ModelDocumentationWordHistories();
        }

        protected internal virtual ModelDocumentationWordHistory CreateModelDocumentationWordHistory(DataObjectBase Parent)
        {
            return new ModelDocumentationWordHistory(Parent);
        }

        protected internal virtual ModelDocumentationWords CreateModelDocumentationWords(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelDocumentationWords(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelField item factory, with the ModelFields collection factory after it. These two are
        /// the only members of this class that create field objects.
        /// </summary>
        protected internal virtual ModelField CreateModelField(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelField(Parent, ReadOnly);
        }

        protected internal virtual ModelFields CreateModelFields(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelFields(Parent, ReadOnly);
        }

        /// <summary>
        /// History collection factory for Model, placed after ModelField by alphabetical order. It
        /// takes no parameters, so the history collection is created without an owner.
        /// </summary>
        protected internal virtual ModelHistories CreateModelHistories()
        {
            return new ModelHistories();
        }

        protected internal virtual ModelHistory CreateModelHistory(DataObjectBase Parent)
        {
            return new ModelHistory(Parent);
        }

        /// <summary>
        /// ModelImportExport item. The Column pair sorts between this method and the
        /// ModelImportExport history factories, and the ModelImportExports collection factory
        /// follows those.
        /// </summary>
        protected internal virtual ModelImportExport CreateModelImportExport(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelImportExport(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelImportExportColumn item factory, with the ModelImportExportColumns collection
        /// factory after it. Parent and ReadOnly reach each constructor in the same order they
        /// arrive.
        /// </summary>
        protected internal virtual ModelImportExportColumn CreateModelImportExportColumn(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelImportExportColumn(Parent, ReadOnly);
        }

        protected internal virtual ModelImportExportColumns CreateModelImportExportColumns(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelImportExportColumns(Parent, ReadOnly);
        }

        protected internal virtual ModelImportExportHistories CreateModelImportExportHistories()
        {
            return new ModelImportExportHistories();
        }

        protected internal virtual ModelImportExportHistory CreateModelImportExportHistory(DataObjectBase Parent)
        {
            return new ModelImportExportHistory(Parent);
        }

        protected internal virtual ModelImportExports CreateModelImportExports(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelImportExports(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelMember item. The AttributeValue group and the member's history pair follow, then
        /// the Relation factories, and then the ModelMembers collection factory.
        /// </summary>
        protected internal virtual ModelMember CreateModelMember(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelMember(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelMemberAttributeValue group of four. Nothing is cached, so a returned object that
        /// the caller discards leaves no trace in this factory.
        /// </summary>
        protected internal virtual ModelMemberAttributeValue CreateModelMemberAttributeValue(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelMemberAttributeValue(Parent, ReadOnly);
        }

        protected internal virtual ModelMemberAttributeValueHistories CreateModelMemberAttributeValueHistories()
        {
            return new ModelMemberAttributeValueHistories();
        }

        protected internal virtual ModelMemberAttributeValueHistory CreateModelMemberAttributeValueHistory(DataObjectBase Parent)
        {
            return new ModelMemberAttributeValueHistory(Parent);
        }

        protected internal virtual ModelMemberAttributeValues CreateModelMemberAttributeValues(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelMemberAttributeValues(Parent, ReadOnly);
        }

        protected internal virtual ModelMemberHistories CreateModelMemberHistories()
        {
            return new ModelMemberHistories();
        }

        protected internal virtual ModelMemberHistory CreateModelMemberHistory(DataObjectBase Parent)
        {
            return new ModelMemberHistory(Parent);
        }

        /// <summary>
        /// ModelMemberRelation item, with its history collection and history entry factories. The
        /// item factory is the member to override to change the relation type produced through this
        /// factory.
        /// </summary>
        protected internal virtual ModelMemberRelation CreateModelMemberRelation(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelMemberRelation(Parent, ReadOnly);
        }

        protected internal virtual ModelMemberRelationHistories CreateModelMemberRelationHistories()
        {
            return new ModelMemberRelationHistories();
        }

        protected internal virtual ModelMemberRelationHistory CreateModelMemberRelationHistory(DataObjectBase Parent)
        {
            return new ModelMemberRelationHistory(Parent);
        }

        protected internal virtual ModelMembers CreateModelMembers(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelMembers(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelParameterFile group. Each factory body is one return statement, so any difference
        /// in behaviour between these members comes from the constructors they call.
        /// </summary>
        protected internal virtual ModelParameterFile CreateModelParameterFile(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelParameterFile(Parent, ReadOnly);
        }

        protected internal virtual ModelParameterFileHistories CreateModelParameterFileHistories()
        {
            return new ModelParameterFileHistories();
        }

        protected internal virtual ModelParameterFileHistory CreateModelParameterFileHistory(DataObjectBase Parent)
        {
            return new ModelParameterFileHistory(Parent);
        }

        protected internal virtual ModelParameterFiles CreateModelParameterFiles(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelParameterFiles(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelPreferredRole item, history collection, history entry and collection. They mirror
        /// the preferred-role groups of the other areas and differ only in the types they create.
        /// </summary>
        protected internal virtual ModelPreferredRole CreateModelPreferredRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelPreferredRole(Parent, ReadOnly);
        }

        protected internal virtual ModelPreferredRoleHistories CreateModelPreferredRoleHistories()
        {
            return new ModelPreferredRoleHistories();
        }

        protected internal virtual ModelPreferredRoleHistory CreateModelPreferredRoleHistory(DataObjectBase Parent)
        {
            return new ModelPreferredRoleHistory(Parent);
        }

        protected internal virtual ModelPreferredRoles CreateModelPreferredRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelPreferredRoles(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelRegisterredRolePermission group of four. To change both the item type and the
        /// collection type, override both methods, because each one constructs only its own type.
        /// </summary>
        protected internal virtual ModelRegisterredRolePermission CreateModelRegisterredRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelRegisterredRolePermission(Parent, ReadOnly);
        }

        protected internal virtual ModelRegisterredRolePermissionHistories CreateModelRegisterredRolePermissionHistories()
        {
            return new ModelRegisterredRolePermissionHistories();
        }

        protected internal virtual ModelRegisterredRolePermissionHistory CreateModelRegisterredRolePermissionHistory(DataObjectBase Parent)
        {
            return new ModelRegisterredRolePermissionHistory(Parent);
        }

        protected internal virtual ModelRegisterredRolePermissions CreateModelRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelRegisterredRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelReplication item, with its history factories. The Item, Variable and VariableSet
        /// factories come next, and the ModelReplications collection factory ends the block.
        /// </summary>
        protected internal virtual ModelReplication CreateModelReplication(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelReplication(Parent, ReadOnly);
        }

        protected internal virtual ModelReplicationHistories CreateModelReplicationHistories()
        {
            return new ModelReplicationHistories();
        }

        protected internal virtual ModelReplicationHistory CreateModelReplicationHistory(DataObjectBase Parent)
        {
            return new ModelReplicationHistory(Parent);
        }

        /// <summary>
        /// ModelReplicationItem item. Its ModelReplicationItems collection factory comes after the
        /// Parameter and Type factories, which sort between the two.
        /// </summary>
        protected internal virtual ModelReplicationItem CreateModelReplicationItem(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelReplicationItem(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelReplicationItemParameter item, with its history collection and history entry
        /// factories. The entry's parent is a DataObjectBase, while the item's parent is a
        /// collection.
        /// </summary>
        protected internal virtual ModelReplicationItemParameter CreateModelReplicationItemParameter(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelReplicationItemParameter(Parent, ReadOnly);
        }

        protected internal virtual ModelReplicationItemParameterHistories CreateModelReplicationItemParameterHistories()
        {
            return new ModelReplicationItemParameterHistories();
        }

        protected internal virtual ModelReplicationItemParameterHistory CreateModelReplicationItemParameterHistory(DataObjectBase Parent)
        {
            return new ModelReplicationItemParameterHistory(Parent);
        }

        /// <summary>
        /// ModelReplicationItemType item factory, with the ModelReplicationItemTypes collection
        /// factory after it. Both take ReadOnly and pass it on.
        /// </summary>
        protected internal virtual ModelReplicationItemType CreateModelReplicationItemType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelReplicationItemType(Parent, ReadOnly);
        }

        protected internal virtual ModelReplicationItemTypes CreateModelReplicationItemTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelReplicationItemTypes(Parent, ReadOnly);
        }

        protected internal virtual ModelReplicationItems CreateModelReplicationItems(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelReplicationItems(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelReplicationVariable item, with its history factories. The ModelReplicationVariables
        /// collection factory comes after the VariableSet group.
        /// </summary>
        protected internal virtual ModelReplicationVariable CreateModelReplicationVariable(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelReplicationVariable(Parent, ReadOnly);
        }

        protected internal virtual ModelReplicationVariableHistories CreateModelReplicationVariableHistories()
        {
            return new ModelReplicationVariableHistories();
        }

        protected internal virtual ModelReplicationVariableHistory CreateModelReplicationVariableHistory(DataObjectBase Parent)
        {
            return new ModelReplicationVariableHistory(Parent);
        }

        /// <summary>
        /// ModelReplicationVariableSet group of four. A caller that passes the same owner twice to
        /// the collection factory gets two independent collections.
        /// </summary>
        protected internal virtual ModelReplicationVariableSet CreateModelReplicationVariableSet(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelReplicationVariableSet(Parent, ReadOnly);
        }

        protected internal virtual ModelReplicationVariableSetHistories CreateModelReplicationVariableSetHistories()
        {
            return new ModelReplicationVariableSetHistories();
        }

        protected internal virtual ModelReplicationVariableSetHistory CreateModelReplicationVariableSetHistory(DataObjectBase Parent)
        {
            return new ModelReplicationVariableSetHistory(Parent);
        }

        protected internal virtual ModelReplicationVariableSets CreateModelReplicationVariableSets(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelReplicationVariableSets(Parent, ReadOnly);
        }

        protected internal virtual ModelReplicationVariables CreateModelReplicationVariables(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelReplicationVariables(Parent, ReadOnly);
        }

        protected internal virtual ModelReplications CreateModelReplications(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelReplications(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelRole item. The AuthorizationObject group, the role's history pair, and the
        /// Permission and Setting groups come before the ModelRoles collection factory.
        /// </summary>
        protected internal virtual ModelRole CreateModelRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelRole(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelRoleAuthorizationObject group of four. These members are protected internal, so a
        /// derived factory in another assembly overrides them as protected.
        /// </summary>
        protected internal virtual ModelRoleAuthorizationObject CreateModelRoleAuthorizationObject(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelRoleAuthorizationObject(Parent, ReadOnly);
        }

        protected internal virtual ModelRoleAuthorizationObjectHistories CreateModelRoleAuthorizationObjectHistories()
        {
            return new ModelRoleAuthorizationObjectHistories();
        }

        protected internal virtual ModelRoleAuthorizationObjectHistory CreateModelRoleAuthorizationObjectHistory(DataObjectBase Parent)
        {
            return new ModelRoleAuthorizationObjectHistory(Parent);
        }

        protected internal virtual ModelRoleAuthorizationObjects CreateModelRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelRoleAuthorizationObjects(Parent, ReadOnly);
        }

        protected internal virtual ModelRoleHistories CreateModelRoleHistories()
        {
            return new ModelRoleHistories();
        }

        protected internal virtual ModelRoleHistory CreateModelRoleHistory(DataObjectBase Parent)
        {
            return new ModelRoleHistory(Parent);
        }

        /// <summary>
        /// ModelRolePermission group. The history entry factory accepts any object derived from
        /// DataObjectBase as its parent.
        /// </summary>
        protected internal virtual ModelRolePermission CreateModelRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelRolePermission(Parent, ReadOnly);
        }

        protected internal virtual ModelRolePermissionHistories CreateModelRolePermissionHistories()
        {
            return new ModelRolePermissionHistories();
        }

        protected internal virtual ModelRolePermissionHistory CreateModelRolePermissionHistory(DataObjectBase Parent)
        {
            return new ModelRolePermissionHistory(Parent);
        }

        protected internal virtual ModelRolePermissions CreateModelRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelRoleSetting item, history collection, history entry and collection. None of these
        /// methods throws by itself; any exception comes from the constructor being called.
        /// </summary>
        protected internal virtual ModelRoleSetting CreateModelRoleSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelRoleSetting(Parent, ReadOnly);
        }

        protected internal virtual ModelRoleSettingHistories CreateModelRoleSettingHistories()
        {
            return new ModelRoleSettingHistories();
        }

        protected internal virtual ModelRoleSettingHistory CreateModelRoleSettingHistory(DataObjectBase Parent)
        {
            return new ModelRoleSettingHistory(Parent);
        }

        protected internal virtual ModelRoleSettings CreateModelRoleSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelRoleSettings(Parent, ReadOnly);
        }

        protected internal virtual ModelRoles CreateModelRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelRoles(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelRule item. The RuleGroup factories, the rule's history pair and the RuleParameter
        /// factories all come before the ModelRules collection factory.
        /// </summary>
        protected internal virtual ModelRule CreateModelRule(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelRule(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelRuleGroup group of four. For example, CreateModelRuleGroup(groups, false)
        /// constructs a group with groups as Parent and ReadOnly false.
        /// </summary>
        protected internal virtual ModelRuleGroup CreateModelRuleGroup(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelRuleGroup(Parent, ReadOnly);
        }

        protected internal virtual ModelRuleGroupHistories CreateModelRuleGroupHistories()
        {
            return new ModelRuleGroupHistories();
        }

        protected internal virtual ModelRuleGroupHistory CreateModelRuleGroupHistory(DataObjectBase Parent)
        {
            return new ModelRuleGroupHistory(Parent);
        }

        protected internal virtual ModelRuleGroups CreateModelRuleGroups(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelRuleGroups(Parent, ReadOnly);
        }

        protected internal virtual ModelRuleHistories CreateModelRuleHistories()
        {
            return new ModelRuleHistories();
        }

        protected internal virtual ModelRuleHistory CreateModelRuleHistory(DataObjectBase Parent)
        {
            return new ModelRuleHistory(Parent);
        }

        /// <summary>
        /// ModelRuleParameter group. The history and history collection factories have no ReadOnly
        /// argument, so those objects are constructed without one.
        /// </summary>
        protected internal virtual ModelRuleParameter CreateModelRuleParameter(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelRuleParameter(Parent, ReadOnly);
        }

        protected internal virtual ModelRuleParameterHistories CreateModelRuleParameterHistories()
        {
            return new ModelRuleParameterHistories();
        }

        protected internal virtual ModelRuleParameterHistory CreateModelRuleParameterHistory(DataObjectBase Parent)
        {
            return new ModelRuleParameterHistory(Parent);
        }

        protected internal virtual ModelRuleParameters CreateModelRuleParameters(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelRuleParameters(Parent, ReadOnly);
        }

        protected internal virtual ModelRules CreateModelRules(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelRules(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelSQLList item, history collection, history entry and collection. As in every group,
        /// each member can be overridden independently of the others.
        /// </summary>
        protected internal virtual ModelSQLList CreateModelSQLList(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelSQLList(Parent, ReadOnly);
        }

        protected internal virtual ModelSQLListHistories CreateModelSQLListHistories()
        {
            return new ModelSQLListHistories();
        }

        protected internal virtual ModelSQLListHistory CreateModelSQLListHistory(DataObjectBase Parent)
        {
            return new ModelSQLListHistory(Parent);
        }

        protected internal virtual ModelSQLLists CreateModelSQLLists(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelSQLLists(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelScript item, with its history factories. The ModelScriptParameter group sorts
        /// between them and the ModelScripts collection factory.
        /// </summary>
        protected internal virtual ModelScript CreateModelScript(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelScript(Parent, ReadOnly);
        }

        protected internal virtual ModelScriptHistories CreateModelScriptHistories()
        {
            return new ModelScriptHistories();
        }

        protected internal virtual ModelScriptHistory CreateModelScriptHistory(DataObjectBase Parent)
        {
            return new ModelScriptHistory(Parent);
        }

        /// <summary>
        /// ModelScriptParameter group of four, building the parameter item, history collection,
        /// history entry and collection from their arguments alone.
        /// </summary>
        protected internal virtual ModelScriptParameter CreateModelScriptParameter(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelScriptParameter(Parent, ReadOnly);
        }

        protected internal virtual ModelScriptParameterHistories CreateModelScriptParameterHistories()
        {
            return new ModelScriptParameterHistories();
        }

        protected internal virtual ModelScriptParameterHistory CreateModelScriptParameterHistory(DataObjectBase Parent)
        {
            return new ModelScriptParameterHistory(Parent);
        }

        protected internal virtual ModelScriptParameters CreateModelScriptParameters(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelScriptParameters(Parent, ReadOnly);
        }

        protected internal virtual ModelScripts CreateModelScripts(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelScripts(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelSet item, with its history factories. The Member and Step factories follow, before
        /// the ModelSets collection factory.
        /// </summary>
        protected internal virtual ModelSet CreateModelSet(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelSet(Parent, ReadOnly);
        }

        protected internal virtual ModelSetHistories CreateModelSetHistories()
        {
            return new ModelSetHistories();
        }

        protected internal virtual ModelSetHistory CreateModelSetHistory(DataObjectBase Parent)
        {
            return new ModelSetHistory(Parent);
        }

        /// <summary>
        /// ModelSetMember item, with its history collection and history entry factories. The item
        /// is given the collection it is created for as Parent.
        /// </summary>
        protected internal virtual ModelSetMember CreateModelSetMember(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelSetMember(Parent, ReadOnly);
        }

        protected internal virtual ModelSetMemberHistories CreateModelSetMemberHistories()
        {
            return new ModelSetMemberHistories();
        }

        protected internal virtual ModelSetMemberHistory CreateModelSetMemberHistory(DataObjectBase Parent)
        {
            return new ModelSetMemberHistory(Parent);
        }

        /// <summary>
        /// ModelSetStep group of four. CreateModelSetSteps returns a newly constructed collection
        /// each time; it does not fetch an existing one from the owner.
        /// </summary>
        protected internal virtual ModelSetStep CreateModelSetStep(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelSetStep(Parent, ReadOnly);
        }

        protected internal virtual ModelSetStepHistories CreateModelSetStepHistories()
        {
            return new ModelSetStepHistories();
        }

        protected internal virtual ModelSetStepHistory CreateModelSetStepHistory(DataObjectBase Parent)
        {
            return new ModelSetStepHistory(Parent);
        }

        protected internal virtual ModelSetSteps CreateModelSetSteps(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelSetSteps(Parent, ReadOnly);
        }

        protected internal virtual ModelSets CreateModelSets(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelSets(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelStoredProcedure item, with its history factories. The parameter factories follow,
        /// and the ModelStoredProcedures collection factory ends the block.
        /// </summary>
        protected internal virtual ModelStoredProcedure CreateModelStoredProcedure(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelStoredProcedure(Parent, ReadOnly);
        }

        protected internal virtual ModelStoredProcedureHistories CreateModelStoredProcedureHistories()
        {
            return new ModelStoredProcedureHistories();
        }

        protected internal virtual ModelStoredProcedureHistory CreateModelStoredProcedureHistory(DataObjectBase Parent)
        {
            return new ModelStoredProcedureHistory(Parent);
        }

        /// <summary>
        /// ModelStoredProcedureParameter group of four. Each factory forwards its arguments to the
        /// constructor of the class it returns.
        /// </summary>
        protected internal virtual ModelStoredProcedureParameter CreateModelStoredProcedureParameter(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelStoredProcedureParameter(Parent, ReadOnly);
        }

        protected internal virtual ModelStoredProcedureParameterHistories CreateModelStoredProcedureParameterHistories()
        {
            return new ModelStoredProcedureParameterHistories();
        }

        protected internal virtual ModelStoredProcedureParameterHistory CreateModelStoredProcedureParameterHistory(DataObjectBase Parent)
        {
            return new ModelStoredProcedureParameterHistory(Parent);
        }

        protected internal virtual ModelStoredProcedureParameters CreateModelStoredProcedureParameters(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelStoredProcedureParameters(Parent, ReadOnly);
        }

        protected internal virtual ModelStoredProcedures CreateModelStoredProcedures(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelStoredProcedures(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelSubcube item, with its history factories. Its step factories come before the
        /// ModelSubcubes collection factory.
        /// </summary>
        protected internal virtual ModelSubcube CreateModelSubcube(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelSubcube(Parent, ReadOnly);
        }

        protected internal virtual ModelSubcubeHistories CreateModelSubcubeHistories()
        {
            return new ModelSubcubeHistories();
        }

        protected internal virtual ModelSubcubeHistory CreateModelSubcubeHistory(DataObjectBase Parent)
        {
            return new ModelSubcubeHistory(Parent);
        }

        /// <summary>
        /// ModelSubcubeStep group. The item and collection factories take separate ReadOnly
        /// arguments, so a collection can be built with true while its items are created with
        /// false, or the other way round.
        /// </summary>
        protected internal virtual ModelSubcubeStep CreateModelSubcubeStep(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelSubcubeStep(Parent, ReadOnly);
        }

        protected internal virtual ModelSubcubeStepHistories CreateModelSubcubeStepHistories()
        {
            return new ModelSubcubeStepHistories();
        }

        protected internal virtual ModelSubcubeStepHistory CreateModelSubcubeStepHistory(DataObjectBase Parent)
        {
            return new ModelSubcubeStepHistory(Parent);
        }

        protected internal virtual ModelSubcubeSteps CreateModelSubcubeSteps(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelSubcubeSteps(Parent, ReadOnly);
        }

        protected internal virtual ModelSubcubes CreateModelSubcubes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelSubcubes(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelTable group of four. The table type is created only by its item factory in this
        /// class.
        /// </summary>
        protected internal virtual ModelTable CreateModelTable(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelTable(Parent, ReadOnly);
        }

        protected internal virtual ModelTableHistories CreateModelTableHistories()
        {
            return new ModelTableHistories();
        }

        protected internal virtual ModelTableHistory CreateModelTableHistory(DataObjectBase Parent)
        {
            return new ModelTableHistory(Parent);
        }

        protected internal virtual ModelTables CreateModelTables(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelTables(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelUserPermission item, history collection, history entry and collection, with the
        /// same shapes and argument order as the user-permission groups of the other areas.
        /// </summary>
        protected internal virtual ModelUserPermission CreateModelUserPermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelUserPermission(Parent, ReadOnly);
        }

        protected internal virtual ModelUserPermissionHistories CreateModelUserPermissionHistories()
        {
            return new ModelUserPermissionHistories();
        }

        protected internal virtual ModelUserPermissionHistory CreateModelUserPermissionHistory(DataObjectBase Parent)
        {
            return new ModelUserPermissionHistory(Parent);
        }

        protected internal virtual ModelUserPermissions CreateModelUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelUserPermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelUserSetting group. The item and collection factories take ReadOnly and the history
        /// factories do not, as in every group of four here.
        /// </summary>
        protected internal virtual ModelUserSetting CreateModelUserSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelUserSetting(Parent, ReadOnly);
        }

        protected internal virtual ModelUserSettingHistories CreateModelUserSettingHistories()
        {
            return new ModelUserSettingHistories();
        }

        protected internal virtual ModelUserSettingHistory CreateModelUserSettingHistory(DataObjectBase Parent)
        {
            return new ModelUserSettingHistory(Parent);
        }

        protected internal virtual ModelUserSettings CreateModelUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelUserSettings(Parent, ReadOnly);
        }

        /// <summary>
        /// ModelView group of four. The view, its histories and its collection each get their own
        /// method, so each type can be substituted separately.
        /// </summary>
        protected internal virtual ModelView CreateModelView(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ModelView(Parent, ReadOnly);
        }

        protected internal virtual ModelViewHistories CreateModelViewHistories()
        {
            return new ModelViewHistories();
        }

        protected internal virtual ModelViewHistory CreateModelViewHistory(DataObjectBase Parent)
        {
            return new ModelViewHistory(Parent);
        }

        protected internal virtual ModelViews CreateModelViews(DataObjectBase Parent, bool ReadOnly)
        {
            return new ModelViews(Parent, ReadOnly);
        }

        /// <summary>
        /// Collection factory for Model, closing the model block. It is built for an owning
        /// DataObjectBase with the caller's ReadOnly flag.
        /// </summary>
        protected internal virtual Models CreateModels(DataObjectBase Parent, bool ReadOnly)
        {
            return new Models(Parent, ReadOnly);
        }

        /// <summary>
        /// Permission item, with its history factories. The PermissionType factories follow, and
        /// the Permissions collection factory comes last.
        /// </summary>
        protected internal virtual Permission CreatePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new Permission(Parent, ReadOnly);
        }

        protected internal virtual PermissionHistories CreatePermissionHistories()
        {
            return new PermissionHistories();
        }

        protected internal virtual PermissionHistory CreatePermissionHistory(DataObjectBase Parent)
        {
            return new PermissionHistory(Parent);
        }

        /// <summary>
        /// PermissionType item factory, with the PermissionTypes collection factory after it. Each
        /// passes both arguments to the constructor and returns the result.
        /// </summary>
        protected internal virtual PermissionType CreatePermissionType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new PermissionType(Parent, ReadOnly);
        }

        protected internal virtual PermissionTypes CreatePermissionTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new PermissionTypes(Parent, ReadOnly);
        }

        protected internal virtual Permissions CreatePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new Permissions(Parent, ReadOnly);
        }

        /// <summary>
        /// Project item factory. The project's history factories sit after the DimensionAttribute
        /// group, and the Projects collection factory comes after every Project... subtype.
        /// </summary>
        protected internal virtual Project CreateProject(DataCollectionBase Parent, bool ReadOnly)
        {
            return new Project(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectAlias group of four. The collection type is named ProjectAliass, and its factory
        /// uses that spelling.
        /// </summary>
        protected internal virtual ProjectAlias CreateProjectAlias(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectAlias(Parent, ReadOnly);
        }

        protected internal virtual ProjectAliasHistories CreateProjectAliasHistories()
        {
            return new ProjectAliasHistories();
        }

        protected internal virtual ProjectAliasHistory CreateProjectAliasHistory(DataObjectBase Parent)
        {
            return new ProjectAliasHistory(Parent);
        }

        protected internal virtual ProjectAliass CreateProjectAliass(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectAliass(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectCacheType item factory, with the ProjectCacheTypes collection factory after it;
        /// both take ReadOnly.
        /// </summary>
        protected internal virtual ProjectCacheType CreateProjectCacheType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectCacheType(Parent, ReadOnly);
        }

        protected internal virtual ProjectCacheTypes CreateProjectCacheTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectCacheTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectCalculation group of four: item, history collection, history entry and
        /// collection, each a single constructor call.
        /// </summary>
        protected internal virtual ProjectCalculation CreateProjectCalculation(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectCalculation(Parent, ReadOnly);
        }

        protected internal virtual ProjectCalculationHistories CreateProjectCalculationHistories()
        {
            return new ProjectCalculationHistories();
        }

        protected internal virtual ProjectCalculationHistory CreateProjectCalculationHistory(DataObjectBase Parent)
        {
            return new ProjectCalculationHistory(Parent);
        }

        protected internal virtual ProjectCalculations CreateProjectCalculations(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectCalculations(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectCommand group. Overriding the item factory leaves the ProjectCommands collection
        /// factory unchanged, so both must be overridden to change both types.
        /// </summary>
        protected internal virtual ProjectCommand CreateProjectCommand(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectCommand(Parent, ReadOnly);
        }

        protected internal virtual ProjectCommandHistories CreateProjectCommandHistories()
        {
            return new ProjectCommandHistories();
        }

        protected internal virtual ProjectCommandHistory CreateProjectCommandHistory(DataObjectBase Parent)
        {
            return new ProjectCommandHistory(Parent);
        }

        protected internal virtual ProjectCommands CreateProjectCommands(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectCommands(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectConsolidation group of four. As elsewhere, a null Parent is not rejected here.
        /// </summary>
        protected internal virtual ProjectConsolidation CreateProjectConsolidation(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectConsolidation(Parent, ReadOnly);
        }

        protected internal virtual ProjectConsolidationHistories CreateProjectConsolidationHistories()
        {
            return new ProjectConsolidationHistories();
        }

        protected internal virtual ProjectConsolidationHistory CreateProjectConsolidationHistory(DataObjectBase Parent)
        {
            return new ProjectConsolidationHistory(Parent);
        }

        protected internal virtual ProjectConsolidations CreateProjectConsolidations(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectConsolidations(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectContent item. The ContentUpdate pair sorts between it and the ProjectContents
        /// collection factory.
        /// </summary>
        protected internal virtual ProjectContent CreateProjectContent(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectContent(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectContentUpdate item factory, with the ProjectContentUpdates collection factory
        /// after it. Both take the usual Parent and ReadOnly.
        /// </summary>
        protected internal virtual ProjectContentUpdate CreateProjectContentUpdate(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectContentUpdate(Parent, ReadOnly);
        }

        protected internal virtual ProjectContentUpdates CreateProjectContentUpdates(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectContentUpdates(Parent, ReadOnly);
        }

        protected internal virtual ProjectContents CreateProjectContents(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectContents(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectCubeAttribute group of four. For instance,
        /// CreateProjectCubeAttributeHistory(attr) returns a new history entry with attr as its
        /// parent.
        /// </summary>
        protected internal virtual ProjectCubeAttribute CreateProjectCubeAttribute(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectCubeAttribute(Parent, ReadOnly);
        }

        protected internal virtual ProjectCubeAttributeHistories CreateProjectCubeAttributeHistories()
        {
            return new ProjectCubeAttributeHistories();
        }

        protected internal virtual ProjectCubeAttributeHistory CreateProjectCubeAttributeHistory(DataObjectBase Parent)
        {
            return new ProjectCubeAttributeHistory(Parent);
        }

        protected internal virtual ProjectCubeAttributes CreateProjectCubeAttributes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectCubeAttributes(Parent, ReadOnly);
        }

        /// <summary>
        /// Has the same signature as ClassFactoryDatabaseSource.CreateProjectDataSource. The two
        /// are separate virtual members of separate classes, so overriding one does not change what
        /// the other returns.
        /// </summary>
        protected internal virtual ProjectDataSource CreateProjectDataSource(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectDataSource(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectDataSourceSetting item, history collection, history entry and collection, each
        /// built only from the supplied arguments.
        /// </summary>
        protected internal virtual ProjectDataSourceSetting CreateProjectDataSourceSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectDataSourceSetting(Parent, ReadOnly);
        }

        protected internal virtual ProjectDataSourceSettingHistories CreateProjectDataSourceSettingHistories()
        {
            return new ProjectDataSourceSettingHistories();
        }

        protected internal virtual ProjectDataSourceSettingHistory CreateProjectDataSourceSettingHistory(DataObjectBase Parent)
        {
            return new ProjectDataSourceSettingHistory(Parent);
        }

        protected internal virtual ProjectDataSourceSettings CreateProjectDataSourceSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectDataSourceSettings(Parent, ReadOnly);
        }

        /// <summary>
        /// Collection factory for ProjectDataSource items. ClassFactoryDatabaseSource has a
        /// matching CreateProjectDataSources, and each class builds its own new instance
        /// independently.
        /// </summary>
        protected internal virtual ProjectDataSources CreateProjectDataSources(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectDataSources(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectDimensionAttribute group of four. It sorts just before the project's own history
        /// factories.
        /// </summary>
        protected internal virtual ProjectDimensionAttribute CreateProjectDimensionAttribute(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectDimensionAttribute(Parent, ReadOnly);
        }

        protected internal virtual ProjectDimensionAttributeHistories CreateProjectDimensionAttributeHistories()
        {
            return new ProjectDimensionAttributeHistories();
        }

        protected internal virtual ProjectDimensionAttributeHistory CreateProjectDimensionAttributeHistory(DataObjectBase Parent)
        {
            return new ProjectDimensionAttributeHistory(Parent);
        }

        protected internal virtual ProjectDimensionAttributes CreateProjectDimensionAttributes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectDimensionAttributes(Parent, ReadOnly);
        }

        protected internal virtual ProjectHistories CreateProjectHistories()
        {
            return new ProjectHistories();
        }

        protected internal virtual ProjectHistory CreateProjectHistory(DataObjectBase Parent)
        {
            return new ProjectHistory(Parent);
        }

        /// <summary>
        /// ProjectLanguage group. Callers get a new language object on each call; no existing one
        /// is looked up.
        /// </summary>
        protected internal virtual ProjectLanguage CreateProjectLanguage(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectLanguage(Parent, ReadOnly);
        }

        protected internal virtual ProjectLanguageHistories CreateProjectLanguageHistories()
        {
            return new ProjectLanguageHistories();
        }

        protected internal virtual ProjectLanguageHistory CreateProjectLanguageHistory(DataObjectBase Parent)
        {
            return new ProjectLanguageHistory(Parent);
        }

        protected internal virtual ProjectLanguages CreateProjectLanguages(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectLanguages(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectList item, with its history factories. The ProjectListType factories follow, then
        /// the ProjectLists collection factory.
        /// </summary>
        protected internal virtual ProjectList CreateProjectList(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectList(Parent, ReadOnly);
        }

        protected internal virtual ProjectListHistories CreateProjectListHistories()
        {
            return new ProjectListHistories();
        }

        protected internal virtual ProjectListHistory CreateProjectListHistory(DataObjectBase Parent)
        {
            return new ProjectListHistory(Parent);
        }

        /// <summary>
        /// ProjectListType item factory, with the ProjectListTypes collection factory after it;
        /// both forward ReadOnly.
        /// </summary>
        protected internal virtual ProjectListType CreateProjectListType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectListType(Parent, ReadOnly);
        }

        protected internal virtual ProjectListTypes CreateProjectListTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectListTypes(Parent, ReadOnly);
        }

        protected internal virtual ProjectLists CreateProjectLists(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectLists(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectMediaType item factory, with its collection factory after it. Together they
        /// follow the same two-member shape as ProjectListType.
        /// </summary>
        protected internal virtual ProjectMediaType CreateProjectMediaType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectMediaType(Parent, ReadOnly);
        }

        protected internal virtual ProjectMediaTypes CreateProjectMediaTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectMediaTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectPreferredRole item, with its history collection and history entry factories. The
        /// history entry factory takes only the parent object.
        /// </summary>
        protected internal virtual ProjectPreferredRole CreateProjectPreferredRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectPreferredRole(Parent, ReadOnly);
        }

        protected internal virtual ProjectPreferredRoleHistories CreateProjectPreferredRoleHistories()
        {
            return new ProjectPreferredRoleHistories();
        }

        protected internal virtual ProjectPreferredRoleHistory CreateProjectPreferredRoleHistory(DataObjectBase Parent)
        {
            return new ProjectPreferredRoleHistory(Parent);
        }

        /// <summary>
        /// ProjectRegisterredRolePermission group of four. Each member can be overridden
        /// separately, since none calls the others.
        /// </summary>
        protected internal virtual ProjectRegisterredRolePermission CreateProjectRegisterredRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectRegisterredRolePermission(Parent, ReadOnly);
        }

        protected internal virtual ProjectRegisterredRolePermissionHistories CreateProjectRegisterredRolePermissionHistories()
        {
            return new ProjectRegisterredRolePermissionHistories();
        }

        protected internal virtual ProjectRegisterredRolePermissionHistory CreateProjectRegisterredRolePermissionHistory(DataObjectBase Parent)
        {
            return new ProjectRegisterredRolePermissionHistory(Parent);
        }

        protected internal virtual ProjectRegisterredRolePermissions CreateProjectRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectRegisterredRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectRole item. The AuthorizationObject factories, the role's history pair, and the
        /// Permission and Setting factories come before the ProjectRoles collection factory.
        /// </summary>
        protected internal virtual ProjectRole CreateProjectRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectRole(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectRoleAuthorizationObject group of four. The item and collection are distinct
        /// classes, each with its own return type.
        /// </summary>
        protected internal virtual ProjectRoleAuthorizationObject CreateProjectRoleAuthorizationObject(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectRoleAuthorizationObject(Parent, ReadOnly);
        }

        protected internal virtual ProjectRoleAuthorizationObjectHistories CreateProjectRoleAuthorizationObjectHistories()
        {
            return new ProjectRoleAuthorizationObjectHistories();
        }

        protected internal virtual ProjectRoleAuthorizationObjectHistory CreateProjectRoleAuthorizationObjectHistory(DataObjectBase Parent)
        {
            return new ProjectRoleAuthorizationObjectHistory(Parent);
        }

        protected internal virtual ProjectRoleAuthorizationObjects CreateProjectRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectRoleAuthorizationObjects(Parent, ReadOnly);
        }

        protected internal virtual ProjectRoleHistories CreateProjectRoleHistories()
        {
            return new ProjectRoleHistories();
        }

        protected internal virtual ProjectRoleHistory CreateProjectRoleHistory(DataObjectBase Parent)
        {
            return new ProjectRoleHistory(Parent);
        }

        /// <summary>
        /// ProjectRolePermission group. The collection's parent is typed as DataObjectBase, so any
        /// object derived from that base can own the collection.
        /// </summary>
        protected internal virtual ProjectRolePermission CreateProjectRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectRolePermission(Parent, ReadOnly);
        }

        protected internal virtual ProjectRolePermissionHistories CreateProjectRolePermissionHistories()
        {
            return new ProjectRolePermissionHistories();
        }

        protected internal virtual ProjectRolePermissionHistory CreateProjectRolePermissionHistory(DataObjectBase Parent)
        {
            return new ProjectRolePermissionHistory(Parent);
        }

        protected internal virtual ProjectRolePermissions CreateProjectRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectRoleSetting group of four. Apart from construction, this factory does nothing
        /// when it creates these objects: nothing is registered and nothing is recorded.
        /// </summary>
        protected internal virtual ProjectRoleSetting CreateProjectRoleSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectRoleSetting(Parent, ReadOnly);
        }

        protected internal virtual ProjectRoleSettingHistories CreateProjectRoleSettingHistories()
        {
            return new ProjectRoleSettingHistories();
        }

        protected internal virtual ProjectRoleSettingHistory CreateProjectRoleSettingHistory(DataObjectBase Parent)
        {
            return new ProjectRoleSettingHistory(Parent);
        }

        protected internal virtual ProjectRoleSettings CreateProjectRoleSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectRoleSettings(Parent, ReadOnly);
        }

        protected internal virtual ProjectRoles CreateProjectRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectRoles(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectSharedMedia group. Its collection type and factory keep the name
        /// ProjectSharedMedias.
        /// </summary>
        protected internal virtual ProjectSharedMedia CreateProjectSharedMedia(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectSharedMedia(Parent, ReadOnly);
        }

        protected internal virtual ProjectSharedMediaHistories CreateProjectSharedMediaHistories()
        {
            return new ProjectSharedMediaHistories();
        }

        protected internal virtual ProjectSharedMediaHistory CreateProjectSharedMediaHistory(DataObjectBase Parent)
        {
            return new ProjectSharedMediaHistory(Parent);
        }

        protected internal virtual ProjectSharedMedias CreateProjectSharedMedias(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectSharedMedias(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectSharedString item, with its history factories. The Type and Value factories
        /// follow, before the ProjectSharedStrings collection factory.
        /// </summary>
        protected internal virtual ProjectSharedString CreateProjectSharedString(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectSharedString(Parent, ReadOnly);
        }

        protected internal virtual ProjectSharedStringHistories CreateProjectSharedStringHistories()
        {
            return new ProjectSharedStringHistories();
        }

        protected internal virtual ProjectSharedStringHistory CreateProjectSharedStringHistory(DataObjectBase Parent)
        {
            return new ProjectSharedStringHistory(Parent);
        }

        /// <summary>
        /// ProjectSharedStringType item factory, with its collection factory after it; both forward
        /// ReadOnly.
        /// </summary>
        protected internal virtual ProjectSharedStringType CreateProjectSharedStringType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectSharedStringType(Parent, ReadOnly);
        }

        protected internal virtual ProjectSharedStringTypes CreateProjectSharedStringTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectSharedStringTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectSharedStringValue group of four. CreateProjectSharedStringValues(str, true)
        /// returns a new collection constructed with ReadOnly true.
        /// </summary>
        protected internal virtual ProjectSharedStringValue CreateProjectSharedStringValue(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectSharedStringValue(Parent, ReadOnly);
        }

        protected internal virtual ProjectSharedStringValueHistories CreateProjectSharedStringValueHistories()
        {
            return new ProjectSharedStringValueHistories();
        }

        protected internal virtual ProjectSharedStringValueHistory CreateProjectSharedStringValueHistory(DataObjectBase Parent)
        {
            return new ProjectSharedStringValueHistory(Parent);
        }

        protected internal virtual ProjectSharedStringValues CreateProjectSharedStringValues(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectSharedStringValues(Parent, ReadOnly);
        }

        protected internal virtual ProjectSharedStrings CreateProjectSharedStrings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectSharedStrings(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectStringHierarchy item, with its history factories. The Member factories follow,
        /// and ProjectStringHierarchys closes the block.
        /// </summary>
        protected internal virtual ProjectStringHierarchy CreateProjectStringHierarchy(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectStringHierarchy(Parent, ReadOnly);
        }

        protected internal virtual ProjectStringHierarchyHistories CreateProjectStringHierarchyHistories()
        {
            return new ProjectStringHierarchyHistories();
        }

        protected internal virtual ProjectStringHierarchyHistory CreateProjectStringHierarchyHistory(DataObjectBase Parent)
        {
            return new ProjectStringHierarchyHistory(Parent);
        }

        /// <summary>
        /// ProjectStringHierarchyMember group of four. Each object is built from the given Parent
        /// and ReadOnly, with no further work.
        /// </summary>
        protected internal virtual ProjectStringHierarchyMember CreateProjectStringHierarchyMember(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectStringHierarchyMember(Parent, ReadOnly);
        }

        protected internal virtual ProjectStringHierarchyMemberHistories CreateProjectStringHierarchyMemberHistories()
        {
            return new ProjectStringHierarchyMemberHistories();
        }

        protected internal virtual ProjectStringHierarchyMemberHistory CreateProjectStringHierarchyMemberHistory(DataObjectBase Parent)
        {
            return new ProjectStringHierarchyMemberHistory(Parent);
        }

        protected internal virtual ProjectStringHierarchyMembers CreateProjectStringHierarchyMembers(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectStringHierarchyMembers(Parent, ReadOnly);
        }

        protected internal virtual ProjectStringHierarchys CreateProjectStringHierarchys(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectStringHierarchys(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectTask item, with its history factories. The ProjectTaskUser factories come before
        /// the ProjectTasks collection factory.
        /// </summary>
        protected internal virtual ProjectTask CreateProjectTask(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectTask(Parent, ReadOnly);
        }

        protected internal virtual ProjectTaskHistories CreateProjectTaskHistories()
        {
            return new ProjectTaskHistories();
        }

        protected internal virtual ProjectTaskHistory CreateProjectTaskHistory(DataObjectBase Parent)
        {
            return new ProjectTaskHistory(Parent);
        }

        /// <summary>
        /// ProjectTaskUser group of four. Each created object is only returned to the caller; the
        /// factory keeps no list of the objects it makes.
        /// </summary>
        protected internal virtual ProjectTaskUser CreateProjectTaskUser(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectTaskUser(Parent, ReadOnly);
        }

        protected internal virtual ProjectTaskUserHistories CreateProjectTaskUserHistories()
        {
            return new ProjectTaskUserHistories();
        }

        protected internal virtual ProjectTaskUserHistory CreateProjectTaskUserHistory(DataObjectBase Parent)
        {
            return new ProjectTaskUserHistory(Parent);
        }

        protected internal virtual ProjectTaskUsers CreateProjectTaskUsers(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectTaskUsers(Parent, ReadOnly);
        }

        protected internal virtual ProjectTasks CreateProjectTasks(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectTasks(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectUserPermission group of four, in the same order of item, histories, history entry
        /// and collection as the other user-permission groups.
        /// </summary>
        protected internal virtual ProjectUserPermission CreateProjectUserPermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectUserPermission(Parent, ReadOnly);
        }

        protected internal virtual ProjectUserPermissionHistories CreateProjectUserPermissionHistories()
        {
            return new ProjectUserPermissionHistories();
        }

        protected internal virtual ProjectUserPermissionHistory CreateProjectUserPermissionHistory(DataObjectBase Parent)
        {
            return new ProjectUserPermissionHistory(Parent);
        }

        protected internal virtual ProjectUserPermissions CreateProjectUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectUserPermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectUserSetting group. Its history factories carry no ReadOnly value.
        /// </summary>
        protected internal virtual ProjectUserSetting CreateProjectUserSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectUserSetting(Parent, ReadOnly);
        }

        protected internal virtual ProjectUserSettingHistories CreateProjectUserSettingHistories()
        {
            return new ProjectUserSettingHistories();
        }

        protected internal virtual ProjectUserSettingHistory CreateProjectUserSettingHistory(DataObjectBase Parent)
        {
            return new ProjectUserSettingHistory(Parent);
        }

        protected internal virtual ProjectUserSettings CreateProjectUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectUserSettings(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectVariable item, with its history factories. The RoleValue and Value factories come
        /// before the ProjectVariables collection factory.
        /// </summary>
        protected internal virtual ProjectVariable CreateProjectVariable(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectVariable(Parent, ReadOnly);
        }

        protected internal virtual ProjectVariableHistories CreateProjectVariableHistories()
        {
            return new ProjectVariableHistories();
        }

        protected internal virtual ProjectVariableHistory CreateProjectVariableHistory(DataObjectBase Parent)
        {
            return new ProjectVariableHistory(Parent);
        }

        /// <summary>
        /// ProjectVariableRoleValue group of four. The item is constructed for the collection
        /// parent it is given.
        /// </summary>
        protected internal virtual ProjectVariableRoleValue CreateProjectVariableRoleValue(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectVariableRoleValue(Parent, ReadOnly);
        }

        protected internal virtual ProjectVariableRoleValueHistories CreateProjectVariableRoleValueHistories()
        {
            return new ProjectVariableRoleValueHistories();
        }

        protected internal virtual ProjectVariableRoleValueHistory CreateProjectVariableRoleValueHistory(DataObjectBase Parent)
        {
            return new ProjectVariableRoleValueHistory(Parent);
        }

        protected internal virtual ProjectVariableRoleValues CreateProjectVariableRoleValues(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectVariableRoleValues(Parent, ReadOnly);
        }

        /// <summary>
        /// ProjectVariableValue group of four. Its collection factory takes the owning
        /// DataObjectBase as Parent.
        /// </summary>
        protected internal virtual ProjectVariableValue CreateProjectVariableValue(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectVariableValue(Parent, ReadOnly);
        }

        protected internal virtual ProjectVariableValueHistories CreateProjectVariableValueHistories()
        {
            return new ProjectVariableValueHistories();
        }

        protected internal virtual ProjectVariableValueHistory CreateProjectVariableValueHistory(DataObjectBase Parent)
        {
            return new ProjectVariableValueHistory(Parent);
        }

        protected internal virtual ProjectVariableValues CreateProjectVariableValues(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectVariableValues(Parent, ReadOnly);
        }

        protected internal virtual ProjectVariables CreateProjectVariables(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectVariables(Parent, ReadOnly);
        }

        /// <summary>
        /// Collection factory for Project items; it closes the project block.
        /// </summary>
        protected internal virtual Projects CreateProjects(DataObjectBase Parent, bool ReadOnly)
        {
            return new Projects(Parent, ReadOnly);
        }

        /// <summary>
        /// RegisterredApplication group of four. The spelling Registerred carries through the item,
        /// history and collection names.
        /// </summary>
        protected internal virtual RegisterredApplication CreateRegisterredApplication(DataCollectionBase Parent, bool ReadOnly)
        {
            return new RegisterredApplication(Parent, ReadOnly);
        }

        protected internal virtual RegisterredApplicationHistories CreateRegisterredApplicationHistories()
        {
            return new RegisterredApplicationHistories();
        }

        protected internal virtual RegisterredApplicationHistory CreateRegisterredApplicationHistory(DataObjectBase Parent)
        {
            return new RegisterredApplicationHistory(Parent);
        }

        protected internal virtual RegisterredApplications CreateRegisterredApplications(DataObjectBase Parent, bool ReadOnly)
        {
            return new RegisterredApplications(Parent, ReadOnly);
        }

        /// <summary>
        /// RegisterredRolePermission group, the one without an area prefix. It has the same four
        /// shapes as the prefixed groups such as ModelRegisterredRolePermission.
        /// </summary>
        protected internal virtual RegisterredRolePermission CreateRegisterredRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new RegisterredRolePermission(Parent, ReadOnly);
        }

        protected internal virtual RegisterredRolePermissionHistories CreateRegisterredRolePermissionHistories()
        {
            return new RegisterredRolePermissionHistories();
        }

        protected internal virtual RegisterredRolePermissionHistory CreateRegisterredRolePermissionHistory(DataObjectBase Parent)
        {
            return new RegisterredRolePermissionHistory(Parent);
        }

        protected internal virtual RegisterredRolePermissions CreateRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new RegisterredRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// Reporting item, at the start of a long block. The reporting history factories come after
        /// the Folder groups, and the Reportings collection factory sits at the end of the block.
        /// </summary>
        protected internal virtual Reporting CreateReporting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new Reporting(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingAlias group of four. The collection type is named ReportingAliass.
        /// </summary>
        protected internal virtual ReportingAlias CreateReportingAlias(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingAlias(Parent, ReadOnly);
        }

        protected internal virtual ReportingAliasHistories CreateReportingAliasHistories()
        {
            return new ReportingAliasHistories();
        }

        protected internal virtual ReportingAliasHistory CreateReportingAliasHistory(DataObjectBase Parent)
        {
            return new ReportingAliasHistory(Parent);
        }

        protected internal virtual ReportingAliass CreateReportingAliass(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingAliass(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingBook item. The book's Folder factories, its history pair, and its Report,
        /// RolePermission, RoleSetting, Type, UserPermission and UserSetting factories all come
        /// before the ReportingBooks collection factory.
        /// </summary>
        protected internal virtual ReportingBook CreateReportingBook(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingBook(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingBookFolder item, with its history factories. Its RolePermission, RoleSetting,
        /// Type, UserPermission and UserSetting factories come before the ReportingBookFolders
        /// collection factory.
        /// </summary>
        protected internal virtual ReportingBookFolder CreateReportingBookFolder(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingBookFolder(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookFolderHistories CreateReportingBookFolderHistories()
        {
            return new ReportingBookFolderHistories();
        }

        protected internal virtual ReportingBookFolderHistory CreateReportingBookFolderHistory(DataObjectBase Parent)
        {
            return new ReportingBookFolderHistory(Parent);
        }

        /// <summary>
        /// ReportingBookFolderRolePermission group of four. The arguments pass through to the
        /// constructors as received.
        /// </summary>
        protected internal virtual ReportingBookFolderRolePermission CreateReportingBookFolderRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingBookFolderRolePermission(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookFolderRolePermissionHistories CreateReportingBookFolderRolePermissionHistories()
        {
            return new ReportingBookFolderRolePermissionHistories();
        }

        protected internal virtual ReportingBookFolderRolePermissionHistory CreateReportingBookFolderRolePermissionHistory(DataObjectBase Parent)
        {
            return new ReportingBookFolderRolePermissionHistory(Parent);
        }

        protected internal virtual ReportingBookFolderRolePermissions CreateReportingBookFolderRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingBookFolderRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingBookFolderRoleSetting item, with its history collection and history entry
        /// factories. The entry takes a DataObjectBase parent and no flag.
        /// </summary>
        protected internal virtual ReportingBookFolderRoleSetting CreateReportingBookFolderRoleSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingBookFolderRoleSetting(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookFolderRoleSettingHistories CreateReportingBookFolderRoleSettingHistories()
        {
            return new ReportingBookFolderRoleSettingHistories();
        }

        protected internal virtual ReportingBookFolderRoleSettingHistory CreateReportingBookFolderRoleSettingHistory(DataObjectBase Parent)
        {
            return new ReportingBookFolderRoleSettingHistory(Parent);
        }

        /// <summary>
        /// ReportingBookFolderType item factory, with the ReportingBookFolderTypes collection
        /// factory after it. Each takes its own ReadOnly.
        /// </summary>
        protected internal virtual ReportingBookFolderType CreateReportingBookFolderType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingBookFolderType(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookFolderTypes CreateReportingBookFolderTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingBookFolderTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingBookFolderUserPermission group of four. Overriding the history entry factory
        /// changes only how history entries are created.
        /// </summary>
        protected internal virtual ReportingBookFolderUserPermission CreateReportingBookFolderUserPermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingBookFolderUserPermission(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookFolderUserPermissionHistories CreateReportingBookFolderUserPermissionHistories()
        {
            return new ReportingBookFolderUserPermissionHistories();
        }

        protected internal virtual ReportingBookFolderUserPermissionHistory CreateReportingBookFolderUserPermissionHistory(DataObjectBase Parent)
        {
            return new ReportingBookFolderUserPermissionHistory(Parent);
        }

        protected internal virtual ReportingBookFolderUserPermissions CreateReportingBookFolderUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingBookFolderUserPermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingBookFolderUserSetting group of four. As with its siblings, two calls with the
        /// same arguments yield two distinct objects.
        /// </summary>
        protected internal virtual ReportingBookFolderUserSetting CreateReportingBookFolderUserSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingBookFolderUserSetting(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookFolderUserSettingHistories CreateReportingBookFolderUserSettingHistories()
        {
            return new ReportingBookFolderUserSettingHistories();
        }

        protected internal virtual ReportingBookFolderUserSettingHistory CreateReportingBookFolderUserSettingHistory(DataObjectBase Parent)
        {
            return new ReportingBookFolderUserSettingHistory(Parent);
        }

        protected internal virtual ReportingBookFolderUserSettings CreateReportingBookFolderUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingBookFolderUserSettings(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookFolders CreateReportingBookFolders(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingBookFolders(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookHistories CreateReportingBookHistories()
        {
            return new ReportingBookHistories();
        }

        protected internal virtual ReportingBookHistory CreateReportingBookHistory(DataObjectBase Parent)
        {
            return new ReportingBookHistory(Parent);
        }

        /// <summary>
        /// ReportingBookReport item. The Action factories and the report's history pair come before
        /// the Type pair and the ReportingBookReports collection factory.
        /// </summary>
        protected internal virtual ReportingBookReport CreateReportingBookReport(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingBookReport(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingBookReportAction group of four, each member returning the concrete type it
        /// constructs.
        /// </summary>
        protected internal virtual ReportingBookReportAction CreateReportingBookReportAction(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingBookReportAction(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookReportActionHistories CreateReportingBookReportActionHistories()
        {
            return new ReportingBookReportActionHistories();
        }

        protected internal virtual ReportingBookReportActionHistory CreateReportingBookReportActionHistory(DataObjectBase Parent)
        {
            return new ReportingBookReportActionHistory(Parent);
        }

        protected internal virtual ReportingBookReportActions CreateReportingBookReportActions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingBookReportActions(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookReportHistories CreateReportingBookReportHistories()
        {
            return new ReportingBookReportHistories();
        }

        protected internal virtual ReportingBookReportHistory CreateReportingBookReportHistory(DataObjectBase Parent)
        {
            return new ReportingBookReportHistory(Parent);
        }

        /// <summary>
        /// ReportingBookReportType item factory, with its collection factory after it. Both forward
        /// Parent and ReadOnly unchanged.
        /// </summary>
        protected internal virtual ReportingBookReportType CreateReportingBookReportType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingBookReportType(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookReportTypes CreateReportingBookReportTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingBookReportTypes(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookReports CreateReportingBookReports(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingBookReports(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingBookRolePermission group of four. Parent is not validated here.
        /// </summary>
        protected internal virtual ReportingBookRolePermission CreateReportingBookRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingBookRolePermission(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookRolePermissionHistories CreateReportingBookRolePermissionHistories()
        {
            return new ReportingBookRolePermissionHistories();
        }

        protected internal virtual ReportingBookRolePermissionHistory CreateReportingBookRolePermissionHistory(DataObjectBase Parent)
        {
            return new ReportingBookRolePermissionHistory(Parent);
        }

        protected internal virtual ReportingBookRolePermissions CreateReportingBookRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingBookRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingBookRoleSetting item, with its history collection and history entry factories.
        /// The history collection is created with no owner at all.
        /// </summary>
        protected internal virtual ReportingBookRoleSetting CreateReportingBookRoleSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingBookRoleSetting(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookRoleSettingHistories CreateReportingBookRoleSettingHistories()
        {
            return new ReportingBookRoleSettingHistories();
        }

        protected internal virtual ReportingBookRoleSettingHistory CreateReportingBookRoleSettingHistory(DataObjectBase Parent)
        {
            return new ReportingBookRoleSettingHistory(Parent);
        }

        /// <summary>
        /// ReportingBookType item factory, with the ReportingBookTypes collection factory after it.
        /// </summary>
        protected internal virtual ReportingBookType CreateReportingBookType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingBookType(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookTypes CreateReportingBookTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingBookTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingBookUserPermission group of four. Any exception from a constructor reaches the
        /// caller unchanged, since nothing here catches it.
        /// </summary>
        protected internal virtual ReportingBookUserPermission CreateReportingBookUserPermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingBookUserPermission(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookUserPermissionHistories CreateReportingBookUserPermissionHistories()
        {
            return new ReportingBookUserPermissionHistories();
        }

        protected internal virtual ReportingBookUserPermissionHistory CreateReportingBookUserPermissionHistory(DataObjectBase Parent)
        {
            return new ReportingBookUserPermissionHistory(Parent);
        }

        protected internal virtual ReportingBookUserPermissions CreateReportingBookUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingBookUserPermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingBookUserSetting group of four. These factories share no state with the others,
        /// so a subclass can override them alone.
        /// </summary>
        protected internal virtual ReportingBookUserSetting CreateReportingBookUserSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingBookUserSetting(Parent, ReadOnly);
        }

        protected internal virtual ReportingBookUserSettingHistories CreateReportingBookUserSettingHistories()
        {
            return new ReportingBookUserSettingHistories();
        }

        protected internal virtual ReportingBookUserSettingHistory CreateReportingBookUserSettingHistory(DataObjectBase Parent)
        {
            return new ReportingBookUserSettingHistory(Parent);
        }

        protected internal virtual ReportingBookUserSettings CreateReportingBookUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingBookUserSettings(Parent, ReadOnly);
        }

        /// <summary>
        /// Collection factory for ReportingBook items. It is owned by the object passed as Parent.
        /// </summary>
        protected internal virtual ReportingBooks CreateReportingBooks(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingBooks(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingFolder item. The Print, RolePermission, RoleSetting, Type, UserPermission and
        /// UserSetting factories come before the ReportingFolders collection factory.
        /// </summary>
        protected internal virtual ReportingFolder CreateReportingFolder(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingFolder(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingFolderPrint group of four. The print item is created for the collection parent
        /// it is given.
        /// </summary>
        protected internal virtual ReportingFolderPrint CreateReportingFolderPrint(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingFolderPrint(Parent, ReadOnly);
        }

        protected internal virtual ReportingFolderPrintHistories CreateReportingFolderPrintHistories()
        {
            return new ReportingFolderPrintHistories();
        }

        protected internal virtual ReportingFolderPrintHistory CreateReportingFolderPrintHistory(DataObjectBase Parent)
        {
            return new ReportingFolderPrintHistory(Parent);
        }

        protected internal virtual ReportingFolderPrints CreateReportingFolderPrints(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingFolderPrints(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingFolderRolePermission group of four. Each member returns a new instance per
        /// call.
        /// </summary>
        protected internal virtual ReportingFolderRolePermission CreateReportingFolderRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingFolderRolePermission(Parent, ReadOnly);
        }

        protected internal virtual ReportingFolderRolePermissionHistories CreateReportingFolderRolePermissionHistories()
        {
            return new ReportingFolderRolePermissionHistories();
        }

        protected internal virtual ReportingFolderRolePermissionHistory CreateReportingFolderRolePermissionHistory(DataObjectBase Parent)
        {
            return new ReportingFolderRolePermissionHistory(Parent);
        }

        protected internal virtual ReportingFolderRolePermissions CreateReportingFolderRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingFolderRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingFolderRoleSetting group of four. As in the other groups, ReadOnly appears only
        /// on the item and collection factories.
        /// </summary>
        protected internal virtual ReportingFolderRoleSetting CreateReportingFolderRoleSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingFolderRoleSetting(Parent, ReadOnly);
        }

        protected internal virtual ReportingFolderRoleSettingHistories CreateReportingFolderRoleSettingHistories()
        {
            return new ReportingFolderRoleSettingHistories();
        }

        protected internal virtual ReportingFolderRoleSettingHistory CreateReportingFolderRoleSettingHistory(DataObjectBase Parent)
        {
            return new ReportingFolderRoleSettingHistory(Parent);
        }

        protected internal virtual ReportingFolderRoleSettings CreateReportingFolderRoleSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingFolderRoleSettings(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingFolderType item factory, with the ReportingFolderTypes collection factory after
        /// it.
        /// </summary>
        protected internal virtual ReportingFolderType CreateReportingFolderType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingFolderType(Parent, ReadOnly);
        }

        protected internal virtual ReportingFolderTypes CreateReportingFolderTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingFolderTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingFolderUserPermission group of four. An override must still return the declared
        /// type or a type derived from it.
        /// </summary>
        protected internal virtual ReportingFolderUserPermission CreateReportingFolderUserPermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingFolderUserPermission(Parent, ReadOnly);
        }

        protected internal virtual ReportingFolderUserPermissionHistories CreateReportingFolderUserPermissionHistories()
        {
            return new ReportingFolderUserPermissionHistories();
        }

        protected internal virtual ReportingFolderUserPermissionHistory CreateReportingFolderUserPermissionHistory(DataObjectBase Parent)
        {
            return new ReportingFolderUserPermissionHistory(Parent);
        }

        protected internal virtual ReportingFolderUserPermissions CreateReportingFolderUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingFolderUserPermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingFolderUserSetting group of four. The history entry factory needs only its
        /// parent object.
        /// </summary>
        protected internal virtual ReportingFolderUserSetting CreateReportingFolderUserSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingFolderUserSetting(Parent, ReadOnly);
        }

        protected internal virtual ReportingFolderUserSettingHistories CreateReportingFolderUserSettingHistories()
        {
            return new ReportingFolderUserSettingHistories();
        }

        protected internal virtual ReportingFolderUserSettingHistory CreateReportingFolderUserSettingHistory(DataObjectBase Parent)
        {
            return new ReportingFolderUserSettingHistory(Parent);
        }

        protected internal virtual ReportingFolderUserSettings CreateReportingFolderUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingFolderUserSettings(Parent, ReadOnly);
        }

        protected internal virtual ReportingFolders CreateReportingFolders(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingFolders(Parent, ReadOnly);
        }

        /// <summary>
        /// History collection factory for Reporting. It sorts here, after the Folder groups, and
        /// like the other history collections it takes no arguments.
        /// </summary>
        protected internal virtual ReportingHistories CreateReportingHistories()
        {
            return new ReportingHistories();
        }

        protected internal virtual ReportingHistory CreateReportingHistory(DataObjectBase Parent)
        {
            return new ReportingHistory(Parent);
        }

        /// <summary>
        /// ReportingJoinedUser group of four. The joined-user item is created for the collection
        /// parent given, with the caller's flag.
        /// </summary>
        protected internal virtual ReportingJoinedUser CreateReportingJoinedUser(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingJoinedUser(Parent, ReadOnly);
        }

        protected internal virtual ReportingJoinedUserHistories CreateReportingJoinedUserHistories()
        {
            return new ReportingJoinedUserHistories();
        }

        protected internal virtual ReportingJoinedUserHistory CreateReportingJoinedUserHistory(DataObjectBase Parent)
        {
            return new ReportingJoinedUserHistory(Parent);
        }

        protected internal virtual ReportingJoinedUsers CreateReportingJoinedUsers(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingJoinedUsers(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingPOV item. The AreaBackground, history, Layout and Setting factories come before
        /// the ReportingPOVs collection factory.
        /// </summary>
        protected internal virtual ReportingPOV CreateReportingPOV(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingPOV(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingPOVAreaBackground item factory, with its collection factory after it; both take
        /// ReadOnly.
        /// </summary>
        protected internal virtual ReportingPOVAreaBackground CreateReportingPOVAreaBackground(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingPOVAreaBackground(Parent, ReadOnly);
        }

        protected internal virtual ReportingPOVAreaBackgrounds CreateReportingPOVAreaBackgrounds(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingPOVAreaBackgrounds(Parent, ReadOnly);
        }

        protected internal virtual ReportingPOVHistories CreateReportingPOVHistories()
        {
            return new ReportingPOVHistories();
        }

        protected internal virtual ReportingPOVHistory CreateReportingPOVHistory(DataObjectBase Parent)
        {
            return new ReportingPOVHistory(Parent);
        }

        /// <summary>
        /// ReportingPOVLayout item, with its history factories. The LayoutMedia pair sorts before
        /// the ReportingPOVLayouts collection factory.
        /// </summary>
        protected internal virtual ReportingPOVLayout CreateReportingPOVLayout(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingPOVLayout(Parent, ReadOnly);
        }

        protected internal virtual ReportingPOVLayoutHistories CreateReportingPOVLayoutHistories()
        {
            return new ReportingPOVLayoutHistories();
        }

        protected internal virtual ReportingPOVLayoutHistory CreateReportingPOVLayoutHistory(DataObjectBase Parent)
        {
            return new ReportingPOVLayoutHistory(Parent);
        }

        /// <summary>
        /// ReportingPOVLayoutMedia item factory, with the ReportingPOVLayoutMedias collection
        /// factory after it.
        /// </summary>
        protected internal virtual ReportingPOVLayoutMedia CreateReportingPOVLayoutMedia(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingPOVLayoutMedia(Parent, ReadOnly);
        }

        protected internal virtual ReportingPOVLayoutMedias CreateReportingPOVLayoutMedias(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingPOVLayoutMedias(Parent, ReadOnly);
        }

        protected internal virtual ReportingPOVLayouts CreateReportingPOVLayouts(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingPOVLayouts(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingPOVSetting group of four. Each member is independent, so overriding one does
        /// not alter the others.
        /// </summary>
        protected internal virtual ReportingPOVSetting CreateReportingPOVSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingPOVSetting(Parent, ReadOnly);
        }

        protected internal virtual ReportingPOVSettingHistories CreateReportingPOVSettingHistories()
        {
            return new ReportingPOVSettingHistories();
        }

        protected internal virtual ReportingPOVSettingHistory CreateReportingPOVSettingHistory(DataObjectBase Parent)
        {
            return new ReportingPOVSettingHistory(Parent);
        }

        protected internal virtual ReportingPOVSettings CreateReportingPOVSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingPOVSettings(Parent, ReadOnly);
        }

        protected internal virtual ReportingPOVs CreateReportingPOVs(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingPOVs(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingPreferredRole group of four, with the same shapes as the preferred-role groups
        /// of the other areas.
        /// </summary>
        protected internal virtual ReportingPreferredRole CreateReportingPreferredRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingPreferredRole(Parent, ReadOnly);
        }

        protected internal virtual ReportingPreferredRoleHistories CreateReportingPreferredRoleHistories()
        {
            return new ReportingPreferredRoleHistories();
        }

        protected internal virtual ReportingPreferredRoleHistory CreateReportingPreferredRoleHistory(DataObjectBase Parent)
        {
            return new ReportingPreferredRoleHistory(Parent);
        }

        protected internal virtual ReportingPreferredRoles CreateReportingPreferredRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingPreferredRoles(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingRegisterredRolePermission group of four. The spelling Registerred must be kept
        /// in overrides.
        /// </summary>
        protected internal virtual ReportingRegisterredRolePermission CreateReportingRegisterredRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingRegisterredRolePermission(Parent, ReadOnly);
        }

        protected internal virtual ReportingRegisterredRolePermissionHistories CreateReportingRegisterredRolePermissionHistories()
        {
            return new ReportingRegisterredRolePermissionHistories();
        }

        protected internal virtual ReportingRegisterredRolePermissionHistory CreateReportingRegisterredRolePermissionHistory(DataObjectBase Parent)
        {
            return new ReportingRegisterredRolePermissionHistory(Parent);
        }

        protected internal virtual ReportingRegisterredRolePermissions CreateReportingRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingRegisterredRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingReport item, with its history factories. The Print, RolePermission,
        /// RoleSetting, Script, Type, UserPermission, UserSetting and Variable factories come
        /// before the ReportingReports collection factory.
        /// </summary>
        protected internal virtual ReportingReport CreateReportingReport(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingReport(Parent, ReadOnly);
        }

        protected internal virtual ReportingReportHistories CreateReportingReportHistories()
        {
            return new ReportingReportHistories();
        }

        protected internal virtual ReportingReportHistory CreateReportingReportHistory(DataObjectBase Parent)
        {
            return new ReportingReportHistory(Parent);
        }

        /// <summary>
        /// ReportingReportPrint group of four. CreateReportingReportPrints(report, false) returns a
        /// new collection with report as Parent and ReadOnly false.
        /// </summary>
        protected internal virtual ReportingReportPrint CreateReportingReportPrint(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingReportPrint(Parent, ReadOnly);
        }

        protected internal virtual ReportingReportPrintHistories CreateReportingReportPrintHistories()
        {
            return new ReportingReportPrintHistories();
        }

        protected internal virtual ReportingReportPrintHistory CreateReportingReportPrintHistory(DataObjectBase Parent)
        {
            return new ReportingReportPrintHistory(Parent);
        }

        protected internal virtual ReportingReportPrints CreateReportingReportPrints(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingReportPrints(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingReportRolePermission group of four. No argument is checked before construction.
        /// </summary>
        protected internal virtual ReportingReportRolePermission CreateReportingReportRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingReportRolePermission(Parent, ReadOnly);
        }

        protected internal virtual ReportingReportRolePermissionHistories CreateReportingReportRolePermissionHistories()
        {
            return new ReportingReportRolePermissionHistories();
        }

        protected internal virtual ReportingReportRolePermissionHistory CreateReportingReportRolePermissionHistory(DataObjectBase Parent)
        {
            return new ReportingReportRolePermissionHistory(Parent);
        }

        protected internal virtual ReportingReportRolePermissions CreateReportingReportRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingReportRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingReportRoleSetting group of four. The history collection takes no owner when it
        /// is made.
        /// </summary>
        protected internal virtual ReportingReportRoleSetting CreateReportingReportRoleSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingReportRoleSetting(Parent, ReadOnly);
        }

        protected internal virtual ReportingReportRoleSettingHistories CreateReportingReportRoleSettingHistories()
        {
            return new ReportingReportRoleSettingHistories();
        }

        protected internal virtual ReportingReportRoleSettingHistory CreateReportingReportRoleSettingHistory(DataObjectBase Parent)
        {
            return new ReportingReportRoleSettingHistory(Parent);
        }

        protected internal virtual ReportingReportRoleSettings CreateReportingReportRoleSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingReportRoleSettings(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingReportScript group of four. Each script object is built only from Parent and
        /// ReadOnly.
        /// </summary>
        protected internal virtual ReportingReportScript CreateReportingReportScript(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingReportScript(Parent, ReadOnly);
        }

        protected internal virtual ReportingReportScriptHistories CreateReportingReportScriptHistories()
        {
            return new ReportingReportScriptHistories();
        }

        protected internal virtual ReportingReportScriptHistory CreateReportingReportScriptHistory(DataObjectBase Parent)
        {
            return new ReportingReportScriptHistory(Parent);
        }

        protected internal virtual ReportingReportScripts CreateReportingReportScripts(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingReportScripts(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingReportType item factory, with the ReportingReportTypes collection factory after
        /// it.
        /// </summary>
        protected internal virtual ReportingReportType CreateReportingReportType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingReportType(Parent, ReadOnly);
        }

        protected internal virtual ReportingReportTypes CreateReportingReportTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingReportTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingReportUserPermission group of four. Nothing is cached between calls.
        /// </summary>
        protected internal virtual ReportingReportUserPermission CreateReportingReportUserPermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingReportUserPermission(Parent, ReadOnly);
        }

        protected internal virtual ReportingReportUserPermissionHistories CreateReportingReportUserPermissionHistories()
        {
            return new ReportingReportUserPermissionHistories();
        }

        protected internal virtual ReportingReportUserPermissionHistory CreateReportingReportUserPermissionHistory(DataObjectBase Parent)
        {
            return new ReportingReportUserPermissionHistory(Parent);
        }

        protected internal virtual ReportingReportUserPermissions CreateReportingReportUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingReportUserPermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingReportUserSetting group of four. Its history entries get a DataObjectBase
        /// parent and no flag.
        /// </summary>
        protected internal virtual ReportingReportUserSetting CreateReportingReportUserSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingReportUserSetting(Parent, ReadOnly);
        }

        protected internal virtual ReportingReportUserSettingHistories CreateReportingReportUserSettingHistories()
        {
            return new ReportingReportUserSettingHistories();
        }

        protected internal virtual ReportingReportUserSettingHistory CreateReportingReportUserSettingHistory(DataObjectBase Parent)
        {
            return new ReportingReportUserSettingHistory(Parent);
        }

        protected internal virtual ReportingReportUserSettings CreateReportingReportUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingReportUserSettings(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingReportVariable item, with its history factories. The VariableVar factories come
        /// before the ReportingReportVariables collection factory.
        /// </summary>
        protected internal virtual ReportingReportVariable CreateReportingReportVariable(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingReportVariable(Parent, ReadOnly);
        }

        protected internal virtual ReportingReportVariableHistories CreateReportingReportVariableHistories()
        {
            return new ReportingReportVariableHistories();
        }

        protected internal virtual ReportingReportVariableHistory CreateReportingReportVariableHistory(DataObjectBase Parent)
        {
            return new ReportingReportVariableHistory(Parent);
        }

        /// <summary>
        /// ReportingReportVariableVar group of four. Each member constructs only the type it
        /// returns.
        /// </summary>
        protected internal virtual ReportingReportVariableVar CreateReportingReportVariableVar(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingReportVariableVar(Parent, ReadOnly);
        }

        protected internal virtual ReportingReportVariableVarHistories CreateReportingReportVariableVarHistories()
        {
            return new ReportingReportVariableVarHistories();
        }

        protected internal virtual ReportingReportVariableVarHistory CreateReportingReportVariableVarHistory(DataObjectBase Parent)
        {
            return new ReportingReportVariableVarHistory(Parent);
        }

        protected internal virtual ReportingReportVariableVars CreateReportingReportVariableVars(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingReportVariableVars(Parent, ReadOnly);
        }

        protected internal virtual ReportingReportVariables CreateReportingReportVariables(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingReportVariables(Parent, ReadOnly);
        }

        protected internal virtual ReportingReports CreateReportingReports(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingReports(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingRole item. The AuthorizationObject pair, the role's history pair, and the
        /// Permission and Setting factories come before the ReportingRoles collection factory.
        /// </summary>
        protected internal virtual ReportingRole CreateReportingRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingRole(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingRoleAuthorizationObject item factory, with its collection factory after it;
        /// both take ReadOnly.
        /// </summary>
        protected internal virtual ReportingRoleAuthorizationObject CreateReportingRoleAuthorizationObject(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingRoleAuthorizationObject(Parent, ReadOnly);
        }

        protected internal virtual ReportingRoleAuthorizationObjects CreateReportingRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingRoleAuthorizationObjects(Parent, ReadOnly);
        }

        protected internal virtual ReportingRoleHistories CreateReportingRoleHistories()
        {
            return new ReportingRoleHistories();
        }

        protected internal virtual ReportingRoleHistory CreateReportingRoleHistory(DataObjectBase Parent)
        {
            return new ReportingRoleHistory(Parent);
        }

        /// <summary>
        /// ReportingRolePermission group of four. The item factory's parent is a collection, and
        /// the collection factory's parent is an object.
        /// </summary>
        protected internal virtual ReportingRolePermission CreateReportingRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingRolePermission(Parent, ReadOnly);
        }

        protected internal virtual ReportingRolePermissionHistories CreateReportingRolePermissionHistories()
        {
            return new ReportingRolePermissionHistories();
        }

        protected internal virtual ReportingRolePermissionHistory CreateReportingRolePermissionHistory(DataObjectBase Parent)
        {
            return new ReportingRolePermissionHistory(Parent);
        }

        protected internal virtual ReportingRolePermissions CreateReportingRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingRoleSetting group of four. A subclass can override any one of these members
        /// without touching the rest.
        /// </summary>
        protected internal virtual ReportingRoleSetting CreateReportingRoleSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingRoleSetting(Parent, ReadOnly);
        }

        protected internal virtual ReportingRoleSettingHistories CreateReportingRoleSettingHistories()
        {
            return new ReportingRoleSettingHistories();
        }

        protected internal virtual ReportingRoleSettingHistory CreateReportingRoleSettingHistory(DataObjectBase Parent)
        {
            return new ReportingRoleSettingHistory(Parent);
        }

        protected internal virtual ReportingRoleSettings CreateReportingRoleSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingRoleSettings(Parent, ReadOnly);
        }

        protected internal virtual ReportingRoles CreateReportingRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingRoles(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingSchedule item. The Activity, DeliveryType and FormatType factories, the
        /// schedule's history pair and the ResultType factories come before the ReportingSchedules
        /// collection factory.
        /// </summary>
        protected internal virtual ReportingSchedule CreateReportingSchedule(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingSchedule(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingScheduleActivity group of four. The collection type and its factory use the
        /// name ReportingScheduleActivitys.
        /// </summary>
        protected internal virtual ReportingScheduleActivity CreateReportingScheduleActivity(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingScheduleActivity(Parent, ReadOnly);
        }

        protected internal virtual ReportingScheduleActivityHistories CreateReportingScheduleActivityHistories()
        {
            return new ReportingScheduleActivityHistories();
        }

        protected internal virtual ReportingScheduleActivityHistory CreateReportingScheduleActivityHistory(DataObjectBase Parent)
        {
            return new ReportingScheduleActivityHistory(Parent);
        }

        protected internal virtual ReportingScheduleActivitys CreateReportingScheduleActivitys(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingScheduleActivitys(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingScheduleDeliveryType item factory, with its collection factory after it. Both
        /// forward ReadOnly unchanged.
        /// </summary>
        protected internal virtual ReportingScheduleDeliveryType CreateReportingScheduleDeliveryType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingScheduleDeliveryType(Parent, ReadOnly);
        }

        protected internal virtual ReportingScheduleDeliveryTypes CreateReportingScheduleDeliveryTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingScheduleDeliveryTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingScheduleFormatType item factory, with its collection factory after it. Each
        /// call builds a new object.
        /// </summary>
        protected internal virtual ReportingScheduleFormatType CreateReportingScheduleFormatType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingScheduleFormatType(Parent, ReadOnly);
        }

        protected internal virtual ReportingScheduleFormatTypes CreateReportingScheduleFormatTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingScheduleFormatTypes(Parent, ReadOnly);
        }

        protected internal virtual ReportingScheduleHistories CreateReportingScheduleHistories()
        {
            return new ReportingScheduleHistories();
        }

        protected internal virtual ReportingScheduleHistory CreateReportingScheduleHistory(DataObjectBase Parent)
        {
            return new ReportingScheduleHistory(Parent);
        }

        /// <summary>
        /// ReportingScheduleResultType item factory, with its collection factory after it. Parent
        /// goes to each constructor without a check.
        /// </summary>
        protected internal virtual ReportingScheduleResultType CreateReportingScheduleResultType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingScheduleResultType(Parent, ReadOnly);
        }

        protected internal virtual ReportingScheduleResultTypes CreateReportingScheduleResultTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingScheduleResultTypes(Parent, ReadOnly);
        }

        protected internal virtual ReportingSchedules CreateReportingSchedules(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingSchedules(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingScript item. The Event and Language factories come before the ReportingScripts
        /// collection factory.
        /// </summary>
        protected internal virtual ReportingScript CreateReportingScript(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingScript(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingScriptEvent item factory, with the ReportingScriptEvents collection factory
        /// after it.
        /// </summary>
        protected internal virtual ReportingScriptEvent CreateReportingScriptEvent(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingScriptEvent(Parent, ReadOnly);
        }

        protected internal virtual ReportingScriptEvents CreateReportingScriptEvents(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingScriptEvents(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingScriptLanguage item factory, with the ReportingScriptLanguages collection
        /// factory after it.
        /// </summary>
        protected internal virtual ReportingScriptLanguage CreateReportingScriptLanguage(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingScriptLanguage(Parent, ReadOnly);
        }

        protected internal virtual ReportingScriptLanguages CreateReportingScriptLanguages(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingScriptLanguages(Parent, ReadOnly);
        }

        protected internal virtual ReportingScripts CreateReportingScripts(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingScripts(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingTaskListview group of four. The history factories take no ReadOnly argument.
        /// </summary>
        protected internal virtual ReportingTaskListview CreateReportingTaskListview(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingTaskListview(Parent, ReadOnly);
        }

        protected internal virtual ReportingTaskListviewHistories CreateReportingTaskListviewHistories()
        {
            return new ReportingTaskListviewHistories();
        }

        protected internal virtual ReportingTaskListviewHistory CreateReportingTaskListviewHistory(DataObjectBase Parent)
        {
            return new ReportingTaskListviewHistory(Parent);
        }

        protected internal virtual ReportingTaskListviews CreateReportingTaskListviews(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingTaskListviews(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingTaskPOV group of four. Each call returns a separate instance.
        /// </summary>
        protected internal virtual ReportingTaskPOV CreateReportingTaskPOV(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingTaskPOV(Parent, ReadOnly);
        }

        protected internal virtual ReportingTaskPOVHistories CreateReportingTaskPOVHistories()
        {
            return new ReportingTaskPOVHistories();
        }

        protected internal virtual ReportingTaskPOVHistory CreateReportingTaskPOVHistory(DataObjectBase Parent)
        {
            return new ReportingTaskPOVHistory(Parent);
        }

        protected internal virtual ReportingTaskPOVs CreateReportingTaskPOVs(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingTaskPOVs(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingTaskReport group of four. The arguments are forwarded in the order they are
        /// received.
        /// </summary>
        protected internal virtual ReportingTaskReport CreateReportingTaskReport(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingTaskReport(Parent, ReadOnly);
        }

        protected internal virtual ReportingTaskReportHistories CreateReportingTaskReportHistories()
        {
            return new ReportingTaskReportHistories();
        }

        protected internal virtual ReportingTaskReportHistory CreateReportingTaskReportHistory(DataObjectBase Parent)
        {
            return new ReportingTaskReportHistory(Parent);
        }

        protected internal virtual ReportingTaskReports CreateReportingTaskReports(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingTaskReports(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingType item factory, with the ReportingTypes collection factory after it.
        /// </summary>
        protected internal virtual ReportingType CreateReportingType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingType(Parent, ReadOnly);
        }

        protected internal virtual ReportingTypes CreateReportingTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingUserPermission group of four, with the same shapes as the user-permission
        /// groups of the other areas.
        /// </summary>
        protected internal virtual ReportingUserPermission CreateReportingUserPermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingUserPermission(Parent, ReadOnly);
        }

        protected internal virtual ReportingUserPermissionHistories CreateReportingUserPermissionHistories()
        {
            return new ReportingUserPermissionHistories();
        }

        protected internal virtual ReportingUserPermissionHistory CreateReportingUserPermissionHistory(DataObjectBase Parent)
        {
            return new ReportingUserPermissionHistory(Parent);
        }

        protected internal virtual ReportingUserPermissions CreateReportingUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingUserPermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// ReportingUserSetting group of four. Its history collection factory has no parameters.
        /// </summary>
        protected internal virtual ReportingUserSetting CreateReportingUserSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ReportingUserSetting(Parent, ReadOnly);
        }

        protected internal virtual ReportingUserSettingHistories CreateReportingUserSettingHistories()
        {
            return new ReportingUserSettingHistories();
        }

        protected internal virtual ReportingUserSettingHistory CreateReportingUserSettingHistory(DataObjectBase Parent)
        {
            return new ReportingUserSettingHistory(Parent);
        }

        protected internal virtual ReportingUserSettings CreateReportingUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ReportingUserSettings(Parent, ReadOnly);
        }

        /// <summary>
        /// Collection factory for Reporting items; it closes the reporting block.
        /// </summary>
        protected internal virtual Reportings CreateReportings(DataObjectBase Parent, bool ReadOnly)
        {
            return new Reportings(Parent, ReadOnly);
        }

        /// <summary>
        /// RepositoryRole item, with its history factories. The Permission factories come before
        /// the RepositoryRoles collection factory.
        /// </summary>
        protected internal virtual RepositoryRole CreateRepositoryRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new RepositoryRole(Parent, ReadOnly);
        }

        protected internal virtual RepositoryRoleHistories CreateRepositoryRoleHistories()
        {
            return new RepositoryRoleHistories();
        }

        protected internal virtual RepositoryRoleHistory CreateRepositoryRoleHistory(DataObjectBase Parent)
        {
            return new RepositoryRoleHistory(Parent);
        }

        /// <summary>
        /// RepositoryRolePermission group of four. Each member can be overridden separately from
        /// the others.
        /// </summary>
        protected internal virtual RepositoryRolePermission CreateRepositoryRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new RepositoryRolePermission(Parent, ReadOnly);
        }

        protected internal virtual RepositoryRolePermissionHistories CreateRepositoryRolePermissionHistories()
        {
            return new RepositoryRolePermissionHistories();
        }

        protected internal virtual RepositoryRolePermissionHistory CreateRepositoryRolePermissionHistory(DataObjectBase Parent)
        {
            return new RepositoryRolePermissionHistory(Parent);
        }

        protected internal virtual RepositoryRolePermissions CreateRepositoryRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new RepositoryRolePermissions(Parent, ReadOnly);
        }

        protected internal virtual RepositoryRoles CreateRepositoryRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new RepositoryRoles(Parent, ReadOnly);
        }

        /// <summary>
        /// Setting item. The AuthenticationLevel, DataType and Type pairs and the Value factories
        /// come before the Settings collection factory.
        /// </summary>
        protected internal virtual Setting CreateSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new Setting(Parent, ReadOnly);
        }

        /// <summary>
        /// SettingAuthenticationLevel item factory, with its collection factory after it; both take
        /// ReadOnly.
        /// </summary>
        protected internal virtual SettingAuthenticationLevel CreateSettingAuthenticationLevel(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SettingAuthenticationLevel(Parent, ReadOnly);
        }

        protected internal virtual SettingAuthenticationLevels CreateSettingAuthenticationLevels(DataObjectBase Parent, bool ReadOnly)
        {
            return new SettingAuthenticationLevels(Parent, ReadOnly);
        }

        /// <summary>
        /// SettingDataType item factory, with the SettingDataTypes collection factory after it.
        /// </summary>
        protected internal virtual SettingDataType CreateSettingDataType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SettingDataType(Parent, ReadOnly);
        }

        protected internal virtual SettingDataTypes CreateSettingDataTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new SettingDataTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// SettingType item factory, with the SettingTypes collection factory after it.
        /// </summary>
        protected internal virtual SettingType CreateSettingType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SettingType(Parent, ReadOnly);
        }

        protected internal virtual SettingTypes CreateSettingTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new SettingTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// SettingValue group of four. A history entry here receives its parent object and nothing
        /// else.
        /// </summary>
        protected internal virtual SettingValue CreateSettingValue(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SettingValue(Parent, ReadOnly);
        }

        protected internal virtual SettingValueHistories CreateSettingValueHistories()
        {
            return new SettingValueHistories();
        }

        protected internal virtual SettingValueHistory CreateSettingValueHistory(DataObjectBase Parent)
        {
            return new SettingValueHistory(Parent);
        }

        protected internal virtual SettingValues CreateSettingValues(DataObjectBase Parent, bool ReadOnly)
        {
            return new SettingValues(Parent, ReadOnly);
        }

        /// <summary>
        /// Collection factory for Setting items, owned by the given object.
        /// </summary>
        protected internal virtual Settings CreateSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new Settings(Parent, ReadOnly);
        }

        /// <summary>
        /// SsoCustomGroup item. The ManualGroup, PropertyValue and Role factories come before the
        /// SsoCustomGroups collection factory.
        /// </summary>
        protected internal virtual SsoCustomGroup CreateSsoCustomGroup(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoCustomGroup(Parent, ReadOnly);
        }

        /// <summary>
        /// SsoCustomGroupManualGroup group of four. Each member returns a new object built from its
        /// arguments.
        /// </summary>
        protected internal virtual SsoCustomGroupManualGroup CreateSsoCustomGroupManualGroup(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoCustomGroupManualGroup(Parent, ReadOnly);
        }

        protected internal virtual SsoCustomGroupManualGroupHistories CreateSsoCustomGroupManualGroupHistories()
        {
            return new SsoCustomGroupManualGroupHistories();
        }

        protected internal virtual SsoCustomGroupManualGroupHistory CreateSsoCustomGroupManualGroupHistory(DataObjectBase Parent)
        {
            return new SsoCustomGroupManualGroupHistory(Parent);
        }

        protected internal virtual SsoCustomGroupManualGroups CreateSsoCustomGroupManualGroups(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoCustomGroupManualGroups(Parent, ReadOnly);
        }

        /// <summary>
        /// SsoCustomGroupPropertyValue item, with its history collection and history entry
        /// factories.
        /// </summary>
        protected internal virtual SsoCustomGroupPropertyValue CreateSsoCustomGroupPropertyValue(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoCustomGroupPropertyValue(Parent, ReadOnly);
        }

        protected internal virtual SsoCustomGroupPropertyValueHistories CreateSsoCustomGroupPropertyValueHistories()
        {
            return new SsoCustomGroupPropertyValueHistories();
        }

        protected internal virtual SsoCustomGroupPropertyValueHistory CreateSsoCustomGroupPropertyValueHistory(DataObjectBase Parent)
        {
            return new SsoCustomGroupPropertyValueHistory(Parent);
        }

        /// <summary>
        /// SsoCustomGroupRole group of four. An override must return an SsoCustomGroupRole or a
        /// type derived from it.
        /// </summary>
        protected internal virtual SsoCustomGroupRole CreateSsoCustomGroupRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoCustomGroupRole(Parent, ReadOnly);
        }

        protected internal virtual SsoCustomGroupRoleHistories CreateSsoCustomGroupRoleHistories()
        {
            return new SsoCustomGroupRoleHistories();
        }

        protected internal virtual SsoCustomGroupRoleHistory CreateSsoCustomGroupRoleHistory(DataObjectBase Parent)
        {
            return new SsoCustomGroupRoleHistory(Parent);
        }

        protected internal virtual SsoCustomGroupRoles CreateSsoCustomGroupRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoCustomGroupRoles(Parent, ReadOnly);
        }

        protected internal virtual SsoCustomGroups CreateSsoCustomGroups(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoCustomGroups(Parent, ReadOnly);
        }

        /// <summary>
        /// SsoCustomUser item, with its history factories. The ManualGroup, PropertyValue and Role
        /// factories come before the SsoCustomUsers collection factory.
        /// </summary>
        protected internal virtual SsoCustomUser CreateSsoCustomUser(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoCustomUser(Parent, ReadOnly);
        }

        protected internal virtual SsoCustomUserHistories CreateSsoCustomUserHistories()
        {
            return new SsoCustomUserHistories();
        }

        protected internal virtual SsoCustomUserHistory CreateSsoCustomUserHistory(DataObjectBase Parent)
        {
            return new SsoCustomUserHistory(Parent);
        }

        /// <summary>
        /// SsoCustomUserManualGroup group of four. Parent is not checked here.
        /// </summary>
        protected internal virtual SsoCustomUserManualGroup CreateSsoCustomUserManualGroup(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoCustomUserManualGroup(Parent, ReadOnly);
        }

        protected internal virtual SsoCustomUserManualGroupHistories CreateSsoCustomUserManualGroupHistories()
        {
            return new SsoCustomUserManualGroupHistories();
        }

        protected internal virtual SsoCustomUserManualGroupHistory CreateSsoCustomUserManualGroupHistory(DataObjectBase Parent)
        {
            return new SsoCustomUserManualGroupHistory(Parent);
        }

        protected internal virtual SsoCustomUserManualGroups CreateSsoCustomUserManualGroups(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoCustomUserManualGroups(Parent, ReadOnly);
        }

        /// <summary>
        /// SsoCustomUserPropertyValue item factory, the only member of this class that creates this
        /// type.
        /// </summary>
        protected internal virtual SsoCustomUserPropertyValue CreateSsoCustomUserPropertyValue(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoCustomUserPropertyValue(Parent, ReadOnly);
        }

        /// <summary>
        /// SsoCustomUserRole group of four. The item and collection factories each take their own
        /// ReadOnly.
        /// </summary>
        protected internal virtual SsoCustomUserRole CreateSsoCustomUserRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoCustomUserRole(Parent, ReadOnly);
        }

        protected internal virtual SsoCustomUserRoleHistories CreateSsoCustomUserRoleHistories()
        {
            return new SsoCustomUserRoleHistories();
        }

        protected internal virtual SsoCustomUserRoleHistory CreateSsoCustomUserRoleHistory(DataObjectBase Parent)
        {
            return new SsoCustomUserRoleHistory(Parent);
        }

        protected internal virtual SsoCustomUserRoles CreateSsoCustomUserRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoCustomUserRoles(Parent, ReadOnly);
        }

        protected internal virtual SsoCustomUsers CreateSsoCustomUsers(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoCustomUsers(Parent, ReadOnly);
        }

        /// <summary>
        /// SsoGlobalPropertyValue item, with its history collection and history entry factories.
        /// </summary>
        protected internal virtual SsoGlobalPropertyValue CreateSsoGlobalPropertyValue(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoGlobalPropertyValue(Parent, ReadOnly);
        }

        protected internal virtual SsoGlobalPropertyValueHistories CreateSsoGlobalPropertyValueHistories()
        {
            return new SsoGlobalPropertyValueHistories();
        }

        protected internal virtual SsoGlobalPropertyValueHistory CreateSsoGlobalPropertyValueHistory(DataObjectBase Parent)
        {
            return new SsoGlobalPropertyValueHistory(Parent);
        }

        /// <summary>
        /// SsoManualGroup item, with its history factories. The PropertyValue and Role factories
        /// come before the SsoManualGroups collection factory.
        /// </summary>
        protected internal virtual SsoManualGroup CreateSsoManualGroup(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoManualGroup(Parent, ReadOnly);
        }

        protected internal virtual SsoManualGroupHistories CreateSsoManualGroupHistories()
        {
            return new SsoManualGroupHistories();
        }

        protected internal virtual SsoManualGroupHistory CreateSsoManualGroupHistory(DataObjectBase Parent)
        {
            return new SsoManualGroupHistory(Parent);
        }

        /// <summary>
        /// SsoManualGroupPropertyValue item factory, with its collection factory after it.
        /// </summary>
        protected internal virtual SsoManualGroupPropertyValue CreateSsoManualGroupPropertyValue(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoManualGroupPropertyValue(Parent, ReadOnly);
        }

        protected internal virtual SsoManualGroupPropertyValues CreateSsoManualGroupPropertyValues(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoManualGroupPropertyValues(Parent, ReadOnly);
        }

        /// <summary>
        /// SsoManualGroupRole group of four. Each call allocates a new instance.
        /// </summary>
        protected internal virtual SsoManualGroupRole CreateSsoManualGroupRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoManualGroupRole(Parent, ReadOnly);
        }

        protected internal virtual SsoManualGroupRoleHistories CreateSsoManualGroupRoleHistories()
        {
            return new SsoManualGroupRoleHistories();
        }

        protected internal virtual SsoManualGroupRoleHistory CreateSsoManualGroupRoleHistory(DataObjectBase Parent)
        {
            return new SsoManualGroupRoleHistory(Parent);
        }

        protected internal virtual SsoManualGroupRoles CreateSsoManualGroupRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoManualGroupRoles(Parent, ReadOnly);
        }

        protected internal virtual SsoManualGroups CreateSsoManualGroups(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoManualGroups(Parent, ReadOnly);
        }

        /// <summary>
        /// SsoManualUser item, with its history factories. The ManualGroup, PropertyValue and Role
        /// factories come before the SsoManualUsers collection factory.
        /// </summary>
        protected internal virtual SsoManualUser CreateSsoManualUser(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoManualUser(Parent, ReadOnly);
        }

        protected internal virtual SsoManualUserHistories CreateSsoManualUserHistories()
        {
            return new SsoManualUserHistories();
        }

        protected internal virtual SsoManualUserHistory CreateSsoManualUserHistory(DataObjectBase Parent)
        {
            return new SsoManualUserHistory(Parent);
        }

        /// <summary>
        /// SsoManualUserManualGroup group of four. None of these members calls another.
        /// </summary>
        protected internal virtual SsoManualUserManualGroup CreateSsoManualUserManualGroup(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoManualUserManualGroup(Parent, ReadOnly);
        }

        protected internal virtual SsoManualUserManualGroupHistories CreateSsoManualUserManualGroupHistories()
        {
            return new SsoManualUserManualGroupHistories();
        }

        protected internal virtual SsoManualUserManualGroupHistory CreateSsoManualUserManualGroupHistory(DataObjectBase Parent)
        {
            return new SsoManualUserManualGroupHistory(Parent);
        }

        protected internal virtual SsoManualUserManualGroups CreateSsoManualUserManualGroups(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoManualUserManualGroups(Parent, ReadOnly);
        }

        /// <summary>
        /// SsoManualUserPropertyValue item, with its history collection and history entry
        /// factories.
        /// </summary>
        protected internal virtual SsoManualUserPropertyValue CreateSsoManualUserPropertyValue(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoManualUserPropertyValue(Parent, ReadOnly);
        }

        protected internal virtual SsoManualUserPropertyValueHistories CreateSsoManualUserPropertyValueHistories()
        {
            return new SsoManualUserPropertyValueHistories();
        }

        protected internal virtual SsoManualUserPropertyValueHistory CreateSsoManualUserPropertyValueHistory(DataObjectBase Parent)
        {
            return new SsoManualUserPropertyValueHistory(Parent);
        }

        /// <summary>
        /// SsoManualUserRole group of four, in the order item, histories, history entry and
        /// collection.
        /// </summary>
        protected internal virtual SsoManualUserRole CreateSsoManualUserRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoManualUserRole(Parent, ReadOnly);
        }

        protected internal virtual SsoManualUserRoleHistories CreateSsoManualUserRoleHistories()
        {
            return new SsoManualUserRoleHistories();
        }

        protected internal virtual SsoManualUserRoleHistory CreateSsoManualUserRoleHistory(DataObjectBase Parent)
        {
            return new SsoManualUserRoleHistory(Parent);
        }

        protected internal virtual SsoManualUserRoles CreateSsoManualUserRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoManualUserRoles(Parent, ReadOnly);
        }

        protected internal virtual SsoManualUsers CreateSsoManualUsers(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoManualUsers(Parent, ReadOnly);
        }

        /// <summary>
        /// SsoPermission group of four. Constructor exceptions pass straight to the caller.
        /// </summary>
        protected internal virtual SsoPermission CreateSsoPermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoPermission(Parent, ReadOnly);
        }

        protected internal virtual SsoPermissionHistories CreateSsoPermissionHistories()
        {
            return new SsoPermissionHistories();
        }

        protected internal virtual SsoPermissionHistory CreateSsoPermissionHistory(DataObjectBase Parent)
        {
            return new SsoPermissionHistory(Parent);
        }

        protected internal virtual SsoPermissions CreateSsoPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoPermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// SsoPropertyDataType item factory, with its collection factory after it.
        /// </summary>
        protected internal virtual SsoPropertyDataType CreateSsoPropertyDataType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoPropertyDataType(Parent, ReadOnly);
        }

        protected internal virtual SsoPropertyDataTypes CreateSsoPropertyDataTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoPropertyDataTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// SsoPropertyDefinition item, with its history factories. The Set factories come before
        /// the SsoPropertyDefinitions collection factory.
        /// </summary>
        protected internal virtual SsoPropertyDefinition CreateSsoPropertyDefinition(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoPropertyDefinition(Parent, ReadOnly);
        }

        protected internal virtual SsoPropertyDefinitionHistories CreateSsoPropertyDefinitionHistories()
        {
            return new SsoPropertyDefinitionHistories();
        }

        protected internal virtual SsoPropertyDefinitionHistory CreateSsoPropertyDefinitionHistory(DataObjectBase Parent)
        {
            return new SsoPropertyDefinitionHistory(Parent);
        }

        /// <summary>
        /// SsoPropertyDefinitionSet group of four. Each member constructs only its own type.
        /// </summary>
        protected internal virtual SsoPropertyDefinitionSet CreateSsoPropertyDefinitionSet(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoPropertyDefinitionSet(Parent, ReadOnly);
        }

        protected internal virtual SsoPropertyDefinitionSetHistories CreateSsoPropertyDefinitionSetHistories()
        {
            return new SsoPropertyDefinitionSetHistories();
        }

        protected internal virtual SsoPropertyDefinitionSetHistory CreateSsoPropertyDefinitionSetHistory(DataObjectBase Parent)
        {
            return new SsoPropertyDefinitionSetHistory(Parent);
        }

        protected internal virtual SsoPropertyDefinitionSets CreateSsoPropertyDefinitionSets(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoPropertyDefinitionSets(Parent, ReadOnly);
        }

        protected internal virtual SsoPropertyDefinitions CreateSsoPropertyDefinitions(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoPropertyDefinitions(Parent, ReadOnly);
        }

        /// <summary>
        /// SsoProvider item. The Entry factories sort between it and the provider's own history
        /// pair.
        /// </summary>
        protected internal virtual SsoProvider CreateSsoProvider(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoProvider(Parent, ReadOnly);
        }

        /// <summary>
        /// SsoProviderEntry item, with its history collection and history entry factories.
        /// </summary>
        protected internal virtual SsoProviderEntry CreateSsoProviderEntry(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoProviderEntry(Parent, ReadOnly);
        }

        protected internal virtual SsoProviderEntryHistories CreateSsoProviderEntryHistories()
        {
            return new SsoProviderEntryHistories();
        }

        protected internal virtual SsoProviderEntryHistory CreateSsoProviderEntryHistory(DataObjectBase Parent)
        {
            return new SsoProviderEntryHistory(Parent);
        }

        /// <summary>
        /// History collection factory for SsoProvider, placed after the Entry factories by
        /// alphabetical order.
        /// </summary>
        protected internal virtual SsoProviderHistories CreateSsoProviderHistories()
        {
            return new SsoProviderHistories();
        }

        protected internal virtual SsoProviderHistory CreateSsoProviderHistory(DataObjectBase Parent)
        {
            return new SsoProviderHistory(Parent);
        }

        /// <summary>
        /// SsoRole item, with its history factories. The Permission factories come before the
        /// SsoRoles collection factory.
        /// </summary>
        protected internal virtual SsoRole CreateSsoRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoRole(Parent, ReadOnly);
        }

        protected internal virtual SsoRoleHistories CreateSsoRoleHistories()
        {
            return new SsoRoleHistories();
        }

        protected internal virtual SsoRoleHistory CreateSsoRoleHistory(DataObjectBase Parent)
        {
            return new SsoRoleHistory(Parent);
        }

        /// <summary>
        /// SsoRolePermission group of four. ReadOnly is forwarded only by the item and collection
        /// factories.
        /// </summary>
        protected internal virtual SsoRolePermission CreateSsoRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoRolePermission(Parent, ReadOnly);
        }

        protected internal virtual SsoRolePermissionHistories CreateSsoRolePermissionHistories()
        {
            return new SsoRolePermissionHistories();
        }

        protected internal virtual SsoRolePermissionHistory CreateSsoRolePermissionHistory(DataObjectBase Parent)
        {
            return new SsoRolePermissionHistory(Parent);
        }

        protected internal virtual SsoRolePermissions CreateSsoRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoRolePermissions(Parent, ReadOnly);
        }

        protected internal virtual SsoRoles CreateSsoRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new SsoRoles(Parent, ReadOnly);
        }

        /// <summary>
        /// SsoSetting item factory, the only member of this class that creates this type.
        /// </summary>
        protected internal virtual SsoSetting CreateSsoSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new SsoSetting(Parent, ReadOnly);
        }

        /// <summary>
        /// Test item, with its history collection and history entry factories after it.
        /// </summary>
        protected internal virtual Test CreateTest(DataCollectionBase Parent, bool ReadOnly)
        {
            return new Test(Parent, ReadOnly);
        }

        protected internal virtual TestHistories CreateTestHistories()
        {
            return new TestHistories();
        }

        protected internal virtual TestHistory CreateTestHistory(DataObjectBase Parent)
        {
            return new TestHistory(Parent);
        }

        /// <summary>
        /// VisualFramework item. This block holds many subtype groups; the VisualFrameworks
        /// collection factory comes near the end, just after CreateVisualFrameworkUserSetting.
        /// </summary>
        protected internal virtual VisualFramework CreateVisualFramework(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFramework(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkAction group of four. Each call builds a new action object.
        /// </summary>
        protected internal virtual VisualFrameworkAction CreateVisualFrameworkAction(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkAction(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkActionHistories CreateVisualFrameworkActionHistories()
        {
            return new VisualFrameworkActionHistories();
        }

        protected internal virtual VisualFrameworkActionHistory CreateVisualFrameworkActionHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkActionHistory(Parent);
        }

        protected internal virtual VisualFrameworkActions CreateVisualFrameworkActions(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkActions(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkHistories CreateVisualFrameworkHistories()
        {
            return new VisualFrameworkHistories();
        }

        protected internal virtual VisualFrameworkHistory CreateVisualFrameworkHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkHistory(Parent);
        }

        /// <summary>
        /// VisualFrameworkIconSubsystemLink group of four. The arguments are forwarded as received.
        /// </summary>
        protected internal virtual VisualFrameworkIconSubsystemLink CreateVisualFrameworkIconSubsystemLink(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkIconSubsystemLink(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkIconSubsystemLinkHistories CreateVisualFrameworkIconSubsystemLinkHistories()
        {
            return new VisualFrameworkIconSubsystemLinkHistories();
        }

        protected internal virtual VisualFrameworkIconSubsystemLinkHistory CreateVisualFrameworkIconSubsystemLinkHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkIconSubsystemLinkHistory(Parent);
        }

        protected internal virtual VisualFrameworkIconSubsystemLinks CreateVisualFrameworkIconSubsystemLinks(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkIconSubsystemLinks(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkMainMenu group of four. Each member can be overridden alone.
        /// </summary>
        protected internal virtual VisualFrameworkMainMenu CreateVisualFrameworkMainMenu(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkMainMenu(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkMainMenuHistories CreateVisualFrameworkMainMenuHistories()
        {
            return new VisualFrameworkMainMenuHistories();
        }

        protected internal virtual VisualFrameworkMainMenuHistory CreateVisualFrameworkMainMenuHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkMainMenuHistory(Parent);
        }

        protected internal virtual VisualFrameworkMainMenus CreateVisualFrameworkMainMenus(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkMainMenus(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkMenu item. The MenuAction factories, the menu's history pair and the
        /// MenuItem factories come before the VisualFrameworkMenus collection factory.
        /// </summary>
        protected internal virtual VisualFrameworkMenu CreateVisualFrameworkMenu(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkMenu(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkMenuAction group of four. No argument is checked here.
        /// </summary>
        protected internal virtual VisualFrameworkMenuAction CreateVisualFrameworkMenuAction(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkMenuAction(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkMenuActionHistories CreateVisualFrameworkMenuActionHistories()
        {
            return new VisualFrameworkMenuActionHistories();
        }

        protected internal virtual VisualFrameworkMenuActionHistory CreateVisualFrameworkMenuActionHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkMenuActionHistory(Parent);
        }

        protected internal virtual VisualFrameworkMenuActions CreateVisualFrameworkMenuActions(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkMenuActions(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkMenuHistories CreateVisualFrameworkMenuHistories()
        {
            return new VisualFrameworkMenuHistories();
        }

        protected internal virtual VisualFrameworkMenuHistory CreateVisualFrameworkMenuHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkMenuHistory(Parent);
        }

        /// <summary>
        /// VisualFrameworkMenuItem item. The MenuItemAction factories and the item's history pair
        /// come before the VisualFrameworkMenuItems collection factory.
        /// </summary>
        protected internal virtual VisualFrameworkMenuItem CreateVisualFrameworkMenuItem(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkMenuItem(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkMenuItemAction group of four. Its history entries get a DataObjectBase
        /// parent.
        /// </summary>
        protected internal virtual VisualFrameworkMenuItemAction CreateVisualFrameworkMenuItemAction(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkMenuItemAction(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkMenuItemActionHistories CreateVisualFrameworkMenuItemActionHistories()
        {
            return new VisualFrameworkMenuItemActionHistories();
        }

        protected internal virtual VisualFrameworkMenuItemActionHistory CreateVisualFrameworkMenuItemActionHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkMenuItemActionHistory(Parent);
        }

        protected internal virtual VisualFrameworkMenuItemActions CreateVisualFrameworkMenuItemActions(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkMenuItemActions(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkMenuItemHistories CreateVisualFrameworkMenuItemHistories()
        {
            return new VisualFrameworkMenuItemHistories();
        }

        protected internal virtual VisualFrameworkMenuItemHistory CreateVisualFrameworkMenuItemHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkMenuItemHistory(Parent);
        }

        protected internal virtual VisualFrameworkMenuItems CreateVisualFrameworkMenuItems(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkMenuItems(Parent, ReadOnly);
        }

        /// <summary>
        /// Collection factory for VisualFrameworkMenu items, owned by the given object.
        /// </summary>
        protected internal virtual VisualFrameworkMenus CreateVisualFrameworkMenus(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkMenus(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkPreferredRole group of four, with the same shapes as the other
        /// preferred-role groups.
        /// </summary>
        protected internal virtual VisualFrameworkPreferredRole CreateVisualFrameworkPreferredRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkPreferredRole(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkPreferredRoleHistories CreateVisualFrameworkPreferredRoleHistories()
        {
            return new VisualFrameworkPreferredRoleHistories();
        }

        protected internal virtual VisualFrameworkPreferredRoleHistory CreateVisualFrameworkPreferredRoleHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkPreferredRoleHistory(Parent);
        }

        protected internal virtual VisualFrameworkPreferredRoles CreateVisualFrameworkPreferredRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkPreferredRoles(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkRegisterredRolePermission group of four. Overrides must keep the
        /// Registerred spelling.
        /// </summary>
        protected internal virtual VisualFrameworkRegisterredRolePermission CreateVisualFrameworkRegisterredRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkRegisterredRolePermission(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkRegisterredRolePermissionHistories CreateVisualFrameworkRegisterredRolePermissionHistories()
        {
            return new VisualFrameworkRegisterredRolePermissionHistories();
        }

        protected internal virtual VisualFrameworkRegisterredRolePermissionHistory CreateVisualFrameworkRegisterredRolePermissionHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkRegisterredRolePermissionHistory(Parent);
        }

        protected internal virtual VisualFrameworkRegisterredRolePermissions CreateVisualFrameworkRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkRegisterredRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkRole item. The AuthorizationObject factories, the role's history pair,
        /// and the Permission and Setting factories come before the VisualFrameworkRoles collection
        /// factory.
        /// </summary>
        protected internal virtual VisualFrameworkRole CreateVisualFrameworkRole(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkRole(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkRoleAuthorizationObject group of four. Each member returns the concrete
        /// type it constructs.
        /// </summary>
        protected internal virtual VisualFrameworkRoleAuthorizationObject CreateVisualFrameworkRoleAuthorizationObject(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkRoleAuthorizationObject(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkRoleAuthorizationObjectHistories CreateVisualFrameworkRoleAuthorizationObjectHistories()
        {
            return new VisualFrameworkRoleAuthorizationObjectHistories();
        }

        protected internal virtual VisualFrameworkRoleAuthorizationObjectHistory CreateVisualFrameworkRoleAuthorizationObjectHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkRoleAuthorizationObjectHistory(Parent);
        }

        protected internal virtual VisualFrameworkRoleAuthorizationObjects CreateVisualFrameworkRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkRoleAuthorizationObjects(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkRoleHistories CreateVisualFrameworkRoleHistories()
        {
            return new VisualFrameworkRoleHistories();
        }

        protected internal virtual VisualFrameworkRoleHistory CreateVisualFrameworkRoleHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkRoleHistory(Parent);
        }

        /// <summary>
        /// VisualFrameworkRolePermission group of four. Two calls with the same arguments give two
        /// objects.
        /// </summary>
        protected internal virtual VisualFrameworkRolePermission CreateVisualFrameworkRolePermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkRolePermission(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkRolePermissionHistories CreateVisualFrameworkRolePermissionHistories()
        {
            return new VisualFrameworkRolePermissionHistories();
        }

        protected internal virtual VisualFrameworkRolePermissionHistory CreateVisualFrameworkRolePermissionHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkRolePermissionHistory(Parent);
        }

        protected internal virtual VisualFrameworkRolePermissions CreateVisualFrameworkRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkRolePermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkRoleSetting group of four. The history collection factory takes no
        /// arguments.
        /// </summary>
        protected internal virtual VisualFrameworkRoleSetting CreateVisualFrameworkRoleSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkRoleSetting(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkRoleSettingHistories CreateVisualFrameworkRoleSettingHistories()
        {
            return new VisualFrameworkRoleSettingHistories();
        }

        protected internal virtual VisualFrameworkRoleSettingHistory CreateVisualFrameworkRoleSettingHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkRoleSettingHistory(Parent);
        }

        protected internal virtual VisualFrameworkRoleSettings CreateVisualFrameworkRoleSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkRoleSettings(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkRoles CreateVisualFrameworkRoles(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkRoles(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkStatusBarItem item. The Action and Type factories come before the
        /// VisualFrameworkStatusBarItems collection factory.
        /// </summary>
        protected internal virtual VisualFrameworkStatusBarItem CreateVisualFrameworkStatusBarItem(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkStatusBarItem(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkStatusBarItemAction group of four. The item and collection factories take
        /// separate flags.
        /// </summary>
        protected internal virtual VisualFrameworkStatusBarItemAction CreateVisualFrameworkStatusBarItemAction(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkStatusBarItemAction(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkStatusBarItemActionHistories CreateVisualFrameworkStatusBarItemActionHistories()
        {
            return new VisualFrameworkStatusBarItemActionHistories();
        }

        protected internal virtual VisualFrameworkStatusBarItemActionHistory CreateVisualFrameworkStatusBarItemActionHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkStatusBarItemActionHistory(Parent);
        }

        protected internal virtual VisualFrameworkStatusBarItemActions CreateVisualFrameworkStatusBarItemActions(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkStatusBarItemActions(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkStatusBarItemType item factory, with its collection factory after it.
        /// </summary>
        protected internal virtual VisualFrameworkStatusBarItemType CreateVisualFrameworkStatusBarItemType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkStatusBarItemType(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkStatusBarItemTypes CreateVisualFrameworkStatusBarItemTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkStatusBarItemTypes(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkStatusBarItems CreateVisualFrameworkStatusBarItems(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkStatusBarItems(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkSubSystem group of four. Parent passes through without a check.
        /// </summary>
        protected internal virtual VisualFrameworkSubSystem CreateVisualFrameworkSubSystem(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkSubSystem(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkSubSystemHistories CreateVisualFrameworkSubSystemHistories()
        {
            return new VisualFrameworkSubSystemHistories();
        }

        protected internal virtual VisualFrameworkSubSystemHistory CreateVisualFrameworkSubSystemHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkSubSystemHistory(Parent);
        }

        protected internal virtual VisualFrameworkSubSystems CreateVisualFrameworkSubSystems(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkSubSystems(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkToolBar item, with its history factories. The ToolBarItem factories come
        /// before the VisualFrameworkToolBars collection factory.
        /// </summary>
        protected internal virtual VisualFrameworkToolBar CreateVisualFrameworkToolBar(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkToolBar(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkToolBarHistories CreateVisualFrameworkToolBarHistories()
        {
            return new VisualFrameworkToolBarHistories();
        }

        protected internal virtual VisualFrameworkToolBarHistory CreateVisualFrameworkToolBarHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkToolBarHistory(Parent);
        }

        /// <summary>
        /// VisualFrameworkToolBarItem item, with its history factories. The ItemType pair sorts
        /// before the VisualFrameworkToolBarItems collection factory.
        /// </summary>
        protected internal virtual VisualFrameworkToolBarItem CreateVisualFrameworkToolBarItem(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkToolBarItem(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkToolBarItemHistories CreateVisualFrameworkToolBarItemHistories()
        {
            return new VisualFrameworkToolBarItemHistories();
        }

        protected internal virtual VisualFrameworkToolBarItemHistory CreateVisualFrameworkToolBarItemHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkToolBarItemHistory(Parent);
        }

        /// <summary>
        /// VisualFrameworkToolBarItemType item factory, with its collection factory after it.
        /// </summary>
        protected internal virtual VisualFrameworkToolBarItemType CreateVisualFrameworkToolBarItemType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkToolBarItemType(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkToolBarItemTypes CreateVisualFrameworkToolBarItemTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkToolBarItemTypes(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkToolBarItems CreateVisualFrameworkToolBarItems(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkToolBarItems(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkToolBars CreateVisualFrameworkToolBars(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkToolBars(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkTreeNode item. The TreeNodeAction factories and the node's history pair
        /// come before the VisualFrameworkTreeNodes collection factory.
        /// </summary>
        protected internal virtual VisualFrameworkTreeNode CreateVisualFrameworkTreeNode(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkTreeNode(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkTreeNodeAction group of four. Each member constructs a new object on
        /// every call.
        /// </summary>
        protected internal virtual VisualFrameworkTreeNodeAction CreateVisualFrameworkTreeNodeAction(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkTreeNodeAction(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkTreeNodeActionHistories CreateVisualFrameworkTreeNodeActionHistories()
        {
            return new VisualFrameworkTreeNodeActionHistories();
        }

        protected internal virtual VisualFrameworkTreeNodeActionHistory CreateVisualFrameworkTreeNodeActionHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkTreeNodeActionHistory(Parent);
        }

        protected internal virtual VisualFrameworkTreeNodeActions CreateVisualFrameworkTreeNodeActions(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkTreeNodeActions(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkTreeNodeHistories CreateVisualFrameworkTreeNodeHistories()
        {
            return new VisualFrameworkTreeNodeHistories();
        }

        protected internal virtual VisualFrameworkTreeNodeHistory CreateVisualFrameworkTreeNodeHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkTreeNodeHistory(Parent);
        }

        protected internal virtual VisualFrameworkTreeNodes CreateVisualFrameworkTreeNodes(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkTreeNodes(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkUserPermission item factory, with its collection factory after it; both
        /// forward ReadOnly.
        /// </summary>
        protected internal virtual VisualFrameworkUserPermission CreateVisualFrameworkUserPermission(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkUserPermission(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkUserPermissions CreateVisualFrameworkUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkUserPermissions(Parent, ReadOnly);
        }

        /// <summary>
        /// VisualFrameworkUserSetting item. Its collection, history entry and history collection
        /// factories follow in that order, with the VisualFrameworks collection factory placed
        /// between them.
        /// </summary>
        protected internal virtual VisualFrameworkUserSetting CreateVisualFrameworkUserSetting(DataCollectionBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkUserSetting(Parent, ReadOnly);
        }

        /// <summary>
        /// Collection factory for VisualFramework items. It takes an owning DataObjectBase, as the
        /// other collection factories do.
        /// </summary>
        protected internal virtual VisualFrameworks CreateVisualFrameworks(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworks(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkUserSettings CreateVisualFrameworkUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            return new VisualFrameworkUserSettings(Parent, ReadOnly);
        }

        protected internal virtual VisualFrameworkUserSettingHistory CreateVisualFrameworkUserSettingHistory(DataObjectBase Parent)
        {
            return new VisualFrameworkUserSettingHistory(Parent);
        }

        protected internal virtual VisualFrameworkUserSettingHistories CreateVisualFrameworkUserSettingHistories()
        {
            return new VisualFrameworkUserSettingHistories();
        }

        /// <summary>
        /// XMLType item factory. Its collection, history entry and history collection factories
        /// follow in that order, with the same four signatures as the other groups.
        /// </summary>
        protected internal virtual XMLType CreateXMLType(DataCollectionBase Parent, bool ReadOnly)
        {
            return new XMLType(Parent, ReadOnly);
        }

        protected internal virtual XMLTypes CreateXMLTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new XMLTypes(Parent, ReadOnly);
        }

        protected internal virtual XMLTypeHistory CreateXMLTypeHistory(DataObjectBase Parent)
        {
            return new XMLTypeHistory(Parent);
        }

        protected internal virtual XMLTypeHistories CreateXMLTypeHistories()
        {
            return new XMLTypeHistories();
        }
    }
}

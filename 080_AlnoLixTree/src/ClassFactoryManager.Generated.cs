using System;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Creates the objects, collections and histories of the tree for one root: objects are
    /// taken from the root's cache when present; the classes themselves come from the project
    /// class factory, which a caller may replace by a derived one.
    /// </summary>
    public sealed partial class ClassFactoryManager
    {
        private readonly Root m_Root;
        private ClassFactoryProject m_FactoryProject = new ClassFactoryProject();
        private long m_ObjectCountProject;

        internal ClassFactoryManager(Root root)
        {
            m_Root = root;
        }

        /// <summary>Number of objects created through this factory.</summary>
        public long ObjectCount { get { return m_ObjectCountProject; } }

        internal Alea CreateAlea(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            Alea obj = m_Root.Cache.GetObject(ID) as Alea;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateAlea(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal AleaHistories CreateAleaHistories(Root root, DataObjectBase Parent)
        {
            AleaHistories coll = m_FactoryProject.CreateAleaHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal AleaHistory CreateAleaHistory(Root root, DataObjectBase Parent)
        {
            AleaHistory obj = m_FactoryProject.CreateAleaHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal AleaPreferredRole CreateAleaPreferredRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AleaPreferredRole obj = m_Root.Cache.GetObject(ID) as AleaPreferredRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateAleaPreferredRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal AleaPreferredRoleHistories CreateAleaPreferredRoleHistories(Root root, DataObjectBase Parent)
        {
            AleaPreferredRoleHistories coll = m_FactoryProject.CreateAleaPreferredRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal AleaPreferredRoleHistory CreateAleaPreferredRoleHistory(Root root, DataObjectBase Parent)
        {
            AleaPreferredRoleHistory obj = m_FactoryProject.CreateAleaPreferredRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal AleaPreferredRoles CreateAleaPreferredRoles(DataObjectBase Parent, bool ReadOnly)
        {
            AleaPreferredRoles obj = m_FactoryProject.CreateAleaPreferredRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal AleaRegisterredRolePermission CreateAleaRegisterredRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AleaRegisterredRolePermission obj = m_Root.Cache.GetObject(ID) as AleaRegisterredRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateAleaRegisterredRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal AleaRegisterredRolePermissionHistories CreateAleaRegisterredRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            AleaRegisterredRolePermissionHistories coll = m_FactoryProject.CreateAleaRegisterredRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal AleaRegisterredRolePermissionHistory CreateAleaRegisterredRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            AleaRegisterredRolePermissionHistory obj = m_FactoryProject.CreateAleaRegisterredRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal AleaRole CreateAleaRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AleaRole obj = m_Root.Cache.GetObject(ID) as AleaRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateAleaRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal AleaRoleAuthorizationObject CreateAleaRoleAuthorizationObject(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AleaRoleAuthorizationObject obj = m_Root.Cache.GetObject(ID) as AleaRoleAuthorizationObject;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateAleaRoleAuthorizationObject(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal AleaRoleAuthorizationObjectHistories CreateAleaRoleAuthorizationObjectHistories(Root root, DataObjectBase Parent)
        {
            AleaRoleAuthorizationObjectHistories coll = m_FactoryProject.CreateAleaRoleAuthorizationObjectHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal AleaRoleAuthorizationObjectHistory CreateAleaRoleAuthorizationObjectHistory(Root root, DataObjectBase Parent)
        {
            AleaRoleAuthorizationObjectHistory obj = m_FactoryProject.CreateAleaRoleAuthorizationObjectHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal AleaRoleAuthorizationObjects CreateAleaRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            AleaRoleAuthorizationObjects obj = m_FactoryProject.CreateAleaRoleAuthorizationObjects(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal AleaRoleHistories CreateAleaRoleHistories(Root root, DataObjectBase Parent)
        {
            AleaRoleHistories coll = m_FactoryProject.CreateAleaRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal AleaRoleHistory CreateAleaRoleHistory(Root root, DataObjectBase Parent)
        {
            AleaRoleHistory obj = m_FactoryProject.CreateAleaRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal AleaRolePermission CreateAleaRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AleaRolePermission obj = m_Root.Cache.GetObject(ID) as AleaRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateAleaRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal AleaRolePermissions CreateAleaRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            AleaRolePermissions obj = m_FactoryProject.CreateAleaRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal AleaRoleSetting CreateAleaRoleSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AleaRoleSetting obj = m_Root.Cache.GetObject(ID) as AleaRoleSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateAleaRoleSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal AleaRoleSettingHistories CreateAleaRoleSettingHistories(Root root, DataObjectBase Parent)
        {
            AleaRoleSettingHistories coll = m_FactoryProject.CreateAleaRoleSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal AleaRoleSettingHistory CreateAleaRoleSettingHistory(Root root, DataObjectBase Parent)
        {
            AleaRoleSettingHistory obj = m_FactoryProject.CreateAleaRoleSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal AleaRoles CreateAleaRoles(DataObjectBase Parent, bool ReadOnly)
        {
            AleaRoles obj = m_FactoryProject.CreateAleaRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal AleaUserPermission CreateAleaUserPermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AleaUserPermission obj = m_Root.Cache.GetObject(ID) as AleaUserPermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateAleaUserPermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal AleaUserPermissionHistories CreateAleaUserPermissionHistories(Root root, DataObjectBase Parent)
        {
            AleaUserPermissionHistories coll = m_FactoryProject.CreateAleaUserPermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal AleaUserPermissionHistory CreateAleaUserPermissionHistory(Root root, DataObjectBase Parent)
        {
            AleaUserPermissionHistory obj = m_FactoryProject.CreateAleaUserPermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal AleaUserPermissions CreateAleaUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            AleaUserPermissions obj = m_FactoryProject.CreateAleaUserPermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal AleaUserSetting CreateAleaUserSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AleaUserSetting obj = m_Root.Cache.GetObject(ID) as AleaUserSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateAleaUserSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal AleaUserSettings CreateAleaUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            AleaUserSettings obj = m_FactoryProject.CreateAleaUserSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal Aleas CreateAleas(DataObjectBase Parent, bool ReadOnly)
        {
            Aleas obj = m_FactoryProject.CreateAleas(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationAccountProperty CreateApplicationAccountProperty(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationAccountProperty obj = m_Root.Cache.GetObject(ID) as ApplicationAccountProperty;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationAccountProperty(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationAccountPropertys CreateApplicationAccountPropertys(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationAccountPropertys obj = m_FactoryProject.CreateApplicationAccountPropertys(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationActivityLog CreateApplicationActivityLog(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationActivityLog obj = m_Root.Cache.GetObject(ID) as ApplicationActivityLog;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationActivityLog(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationActivityLogs CreateApplicationActivityLogs(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationActivityLogs obj = m_FactoryProject.CreateApplicationActivityLogs(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationBookingAccounting CreateApplicationBookingAccounting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationBookingAccounting obj = m_Root.Cache.GetObject(ID) as ApplicationBookingAccounting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationBookingAccounting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationBookingAccountingHistories CreateApplicationBookingAccountingHistories(Root root, DataObjectBase Parent)
        {
            ApplicationBookingAccountingHistories coll = m_FactoryProject.CreateApplicationBookingAccountingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationBookingAccountingHistory CreateApplicationBookingAccountingHistory(Root root, DataObjectBase Parent)
        {
            ApplicationBookingAccountingHistory obj = m_FactoryProject.CreateApplicationBookingAccountingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationBookingAccountings CreateApplicationBookingAccountings(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationBookingAccountings obj = m_FactoryProject.CreateApplicationBookingAccountings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationBookingData CreateApplicationBookingData(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationBookingData obj = m_Root.Cache.GetObject(ID) as ApplicationBookingData;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationBookingData(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationBookingDatas CreateApplicationBookingDatas(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationBookingDatas obj = m_FactoryProject.CreateApplicationBookingDatas(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationBookingLock CreateApplicationBookingLock(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationBookingLock obj = m_Root.Cache.GetObject(ID) as ApplicationBookingLock;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationBookingLock(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationBookingLockHistories CreateApplicationBookingLockHistories(Root root, DataObjectBase Parent)
        {
            ApplicationBookingLockHistories coll = m_FactoryProject.CreateApplicationBookingLockHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationBookingLockHistory CreateApplicationBookingLockHistory(Root root, DataObjectBase Parent)
        {
            ApplicationBookingLockHistory obj = m_FactoryProject.CreateApplicationBookingLockHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationBookingLocks CreateApplicationBookingLocks(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationBookingLocks obj = m_FactoryProject.CreateApplicationBookingLocks(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationBookingModule CreateApplicationBookingModule(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationBookingModule obj = m_Root.Cache.GetObject(ID) as ApplicationBookingModule;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationBookingModule(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationBookingModuleHistories CreateApplicationBookingModuleHistories(Root root, DataObjectBase Parent)
        {
            ApplicationBookingModuleHistories coll = m_FactoryProject.CreateApplicationBookingModuleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationBookingModuleHistory CreateApplicationBookingModuleHistory(Root root, DataObjectBase Parent)
        {
            ApplicationBookingModuleHistory obj = m_FactoryProject.CreateApplicationBookingModuleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationBookingModules CreateApplicationBookingModules(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationBookingModules obj = m_FactoryProject.CreateApplicationBookingModules(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationBookingStore CreateApplicationBookingStore(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationBookingStore obj = m_Root.Cache.GetObject(ID) as ApplicationBookingStore;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationBookingStore(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationBookingStoreAlias CreateApplicationBookingStoreAlias(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationBookingStoreAlias obj = m_Root.Cache.GetObject(ID) as ApplicationBookingStoreAlias;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationBookingStoreAlias(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationBookingStoreAliasHistories CreateApplicationBookingStoreAliasHistories(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStoreAliasHistories coll = m_FactoryProject.CreateApplicationBookingStoreAliasHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationBookingStoreAliasHistory CreateApplicationBookingStoreAliasHistory(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStoreAliasHistory obj = m_FactoryProject.CreateApplicationBookingStoreAliasHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationBookingStoreAliass CreateApplicationBookingStoreAliass(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationBookingStoreAliass obj = m_FactoryProject.CreateApplicationBookingStoreAliass(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationBookingStorePreferredRole CreateApplicationBookingStorePreferredRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationBookingStorePreferredRole obj = m_Root.Cache.GetObject(ID) as ApplicationBookingStorePreferredRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationBookingStorePreferredRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationBookingStorePreferredRoleHistories CreateApplicationBookingStorePreferredRoleHistories(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStorePreferredRoleHistories coll = m_FactoryProject.CreateApplicationBookingStorePreferredRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationBookingStorePreferredRoleHistory CreateApplicationBookingStorePreferredRoleHistory(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStorePreferredRoleHistory obj = m_FactoryProject.CreateApplicationBookingStorePreferredRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationBookingStoreRegisterredRolePermission CreateApplicationBookingStoreRegisterredRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationBookingStoreRegisterredRolePermission obj = m_Root.Cache.GetObject(ID) as ApplicationBookingStoreRegisterredRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationBookingStoreRegisterredRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationBookingStoreRegisterredRolePermissionHistories CreateApplicationBookingStoreRegisterredRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStoreRegisterredRolePermissionHistories coll = m_FactoryProject.CreateApplicationBookingStoreRegisterredRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationBookingStoreRegisterredRolePermissionHistory CreateApplicationBookingStoreRegisterredRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStoreRegisterredRolePermissionHistory obj = m_FactoryProject.CreateApplicationBookingStoreRegisterredRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationBookingStoreRegisterredRolePermissions CreateApplicationBookingStoreRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationBookingStoreRegisterredRolePermissions obj = m_FactoryProject.CreateApplicationBookingStoreRegisterredRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationBookingStoreRole CreateApplicationBookingStoreRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationBookingStoreRole obj = m_Root.Cache.GetObject(ID) as ApplicationBookingStoreRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationBookingStoreRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationBookingStoreRoleAuthorizationObject CreateApplicationBookingStoreRoleAuthorizationObject(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationBookingStoreRoleAuthorizationObject obj = m_Root.Cache.GetObject(ID) as ApplicationBookingStoreRoleAuthorizationObject;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationBookingStoreRoleAuthorizationObject(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationBookingStoreRoleAuthorizationObjectHistories CreateApplicationBookingStoreRoleAuthorizationObjectHistories(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStoreRoleAuthorizationObjectHistories coll = m_FactoryProject.CreateApplicationBookingStoreRoleAuthorizationObjectHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationBookingStoreRoleAuthorizationObjectHistory CreateApplicationBookingStoreRoleAuthorizationObjectHistory(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStoreRoleAuthorizationObjectHistory obj = m_FactoryProject.CreateApplicationBookingStoreRoleAuthorizationObjectHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationBookingStoreRoleAuthorizationObjects CreateApplicationBookingStoreRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationBookingStoreRoleAuthorizationObjects obj = m_FactoryProject.CreateApplicationBookingStoreRoleAuthorizationObjects(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationBookingStoreRoleHistories CreateApplicationBookingStoreRoleHistories(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStoreRoleHistories coll = m_FactoryProject.CreateApplicationBookingStoreRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationBookingStoreRoleHistory CreateApplicationBookingStoreRoleHistory(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStoreRoleHistory obj = m_FactoryProject.CreateApplicationBookingStoreRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationBookingStoreRolePermission CreateApplicationBookingStoreRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationBookingStoreRolePermission obj = m_Root.Cache.GetObject(ID) as ApplicationBookingStoreRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationBookingStoreRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationBookingStoreRolePermissionHistories CreateApplicationBookingStoreRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStoreRolePermissionHistories coll = m_FactoryProject.CreateApplicationBookingStoreRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationBookingStoreRolePermissionHistory CreateApplicationBookingStoreRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStoreRolePermissionHistory obj = m_FactoryProject.CreateApplicationBookingStoreRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationBookingStoreRolePermissions CreateApplicationBookingStoreRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationBookingStoreRolePermissions obj = m_FactoryProject.CreateApplicationBookingStoreRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationBookingStoreRoleSetting CreateApplicationBookingStoreRoleSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationBookingStoreRoleSetting obj = m_Root.Cache.GetObject(ID) as ApplicationBookingStoreRoleSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationBookingStoreRoleSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationBookingStoreRoleSettingHistories CreateApplicationBookingStoreRoleSettingHistories(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStoreRoleSettingHistories coll = m_FactoryProject.CreateApplicationBookingStoreRoleSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationBookingStoreRoleSettingHistory CreateApplicationBookingStoreRoleSettingHistory(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStoreRoleSettingHistory obj = m_FactoryProject.CreateApplicationBookingStoreRoleSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationBookingStoreRoleSettings CreateApplicationBookingStoreRoleSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationBookingStoreRoleSettings obj = m_FactoryProject.CreateApplicationBookingStoreRoleSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationBookingStoreRoles CreateApplicationBookingStoreRoles(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationBookingStoreRoles obj = m_FactoryProject.CreateApplicationBookingStoreRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationBookingStoreUserPermission CreateApplicationBookingStoreUserPermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationBookingStoreUserPermission obj = m_Root.Cache.GetObject(ID) as ApplicationBookingStoreUserPermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationBookingStoreUserPermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationBookingStoreUserPermissionHistories CreateApplicationBookingStoreUserPermissionHistories(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStoreUserPermissionHistories coll = m_FactoryProject.CreateApplicationBookingStoreUserPermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationBookingStoreUserPermissionHistory CreateApplicationBookingStoreUserPermissionHistory(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStoreUserPermissionHistory obj = m_FactoryProject.CreateApplicationBookingStoreUserPermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationBookingStoreUserPermissions CreateApplicationBookingStoreUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationBookingStoreUserPermissions obj = m_FactoryProject.CreateApplicationBookingStoreUserPermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationBookingStoreUserSetting CreateApplicationBookingStoreUserSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationBookingStoreUserSetting obj = m_Root.Cache.GetObject(ID) as ApplicationBookingStoreUserSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationBookingStoreUserSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationBookingStoreUserSettingHistories CreateApplicationBookingStoreUserSettingHistories(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStoreUserSettingHistories coll = m_FactoryProject.CreateApplicationBookingStoreUserSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationBookingStoreUserSettingHistory CreateApplicationBookingStoreUserSettingHistory(Root root, DataObjectBase Parent)
        {
            ApplicationBookingStoreUserSettingHistory obj = m_FactoryProject.CreateApplicationBookingStoreUserSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationBookingStoreUserSettings CreateApplicationBookingStoreUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationBookingStoreUserSettings obj = m_FactoryProject.CreateApplicationBookingStoreUserSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationBookingStores CreateApplicationBookingStores(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationBookingStores obj = m_FactoryProject.CreateApplicationBookingStores(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationBookingType CreateApplicationBookingType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationBookingType obj = m_Root.Cache.GetObject(ID) as ApplicationBookingType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationBookingType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationBookingTypes CreateApplicationBookingTypes(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationBookingTypes obj = m_FactoryProject.CreateApplicationBookingTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationParticipation CreateApplicationParticipation(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationParticipation obj = m_Root.Cache.GetObject(ID) as ApplicationParticipation;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationParticipation(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationParticipationChange CreateApplicationParticipationChange(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationParticipationChange obj = m_Root.Cache.GetObject(ID) as ApplicationParticipationChange;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationParticipationChange(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationParticipationEquity CreateApplicationParticipationEquity(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationParticipationEquity obj = m_Root.Cache.GetObject(ID) as ApplicationParticipationEquity;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationParticipationEquity(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationParticipationHistories CreateApplicationParticipationHistories(Root root, DataObjectBase Parent)
        {
            ApplicationParticipationHistories coll = m_FactoryProject.CreateApplicationParticipationHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationParticipationHistory CreateApplicationParticipationHistory(Root root, DataObjectBase Parent)
        {
            ApplicationParticipationHistory obj = m_FactoryProject.CreateApplicationParticipationHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationParticipationReserve CreateApplicationParticipationReserve(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationParticipationReserve obj = m_Root.Cache.GetObject(ID) as ApplicationParticipationReserve;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationParticipationReserve(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationParticipationReserveHistories CreateApplicationParticipationReserveHistories(Root root, DataObjectBase Parent)
        {
            ApplicationParticipationReserveHistories coll = m_FactoryProject.CreateApplicationParticipationReserveHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationParticipationReserveHistory CreateApplicationParticipationReserveHistory(Root root, DataObjectBase Parent)
        {
            ApplicationParticipationReserveHistory obj = m_FactoryProject.CreateApplicationParticipationReserveHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationPlanning CreateApplicationPlanning(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationPlanning obj = m_Root.Cache.GetObject(ID) as ApplicationPlanning;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationPlanning(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationPlanningActivityLog CreateApplicationPlanningActivityLog(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationPlanningActivityLog obj = m_Root.Cache.GetObject(ID) as ApplicationPlanningActivityLog;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationPlanningActivityLog(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationPlanningActivityLogs CreateApplicationPlanningActivityLogs(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationPlanningActivityLogs obj = m_FactoryProject.CreateApplicationPlanningActivityLogs(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationPlanningDefinition CreateApplicationPlanningDefinition(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationPlanningDefinition obj = m_Root.Cache.GetObject(ID) as ApplicationPlanningDefinition;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationPlanningDefinition(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationPlanningDefinitionHistories CreateApplicationPlanningDefinitionHistories(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningDefinitionHistories coll = m_FactoryProject.CreateApplicationPlanningDefinitionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationPlanningDefinitionHistory CreateApplicationPlanningDefinitionHistory(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningDefinitionHistory obj = m_FactoryProject.CreateApplicationPlanningDefinitionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationPlanningDefinitions CreateApplicationPlanningDefinitions(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationPlanningDefinitions obj = m_FactoryProject.CreateApplicationPlanningDefinitions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationPlanningHistories CreateApplicationPlanningHistories(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningHistories coll = m_FactoryProject.CreateApplicationPlanningHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationPlanningHistory CreateApplicationPlanningHistory(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningHistory obj = m_FactoryProject.CreateApplicationPlanningHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationPlanningPreferredRole CreateApplicationPlanningPreferredRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationPlanningPreferredRole obj = m_Root.Cache.GetObject(ID) as ApplicationPlanningPreferredRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationPlanningPreferredRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationPlanningPreferredRoleHistories CreateApplicationPlanningPreferredRoleHistories(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningPreferredRoleHistories coll = m_FactoryProject.CreateApplicationPlanningPreferredRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationPlanningPreferredRoleHistory CreateApplicationPlanningPreferredRoleHistory(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningPreferredRoleHistory obj = m_FactoryProject.CreateApplicationPlanningPreferredRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationPlanningPreferredRoles CreateApplicationPlanningPreferredRoles(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationPlanningPreferredRoles obj = m_FactoryProject.CreateApplicationPlanningPreferredRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationPlanningRegisterredRolePermission CreateApplicationPlanningRegisterredRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationPlanningRegisterredRolePermission obj = m_Root.Cache.GetObject(ID) as ApplicationPlanningRegisterredRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationPlanningRegisterredRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationPlanningRegisterredRolePermissionHistories CreateApplicationPlanningRegisterredRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningRegisterredRolePermissionHistories coll = m_FactoryProject.CreateApplicationPlanningRegisterredRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationPlanningRegisterredRolePermissionHistory CreateApplicationPlanningRegisterredRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningRegisterredRolePermissionHistory obj = m_FactoryProject.CreateApplicationPlanningRegisterredRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationPlanningRegisterredRolePermissions CreateApplicationPlanningRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationPlanningRegisterredRolePermissions obj = m_FactoryProject.CreateApplicationPlanningRegisterredRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationPlanningRole CreateApplicationPlanningRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationPlanningRole obj = m_Root.Cache.GetObject(ID) as ApplicationPlanningRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationPlanningRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationPlanningRoleAuthorizationObject CreateApplicationPlanningRoleAuthorizationObject(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationPlanningRoleAuthorizationObject obj = m_Root.Cache.GetObject(ID) as ApplicationPlanningRoleAuthorizationObject;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationPlanningRoleAuthorizationObject(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationPlanningRoleAuthorizationObjectHistories CreateApplicationPlanningRoleAuthorizationObjectHistories(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningRoleAuthorizationObjectHistories coll = m_FactoryProject.CreateApplicationPlanningRoleAuthorizationObjectHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationPlanningRoleAuthorizationObjectHistory CreateApplicationPlanningRoleAuthorizationObjectHistory(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningRoleAuthorizationObjectHistory obj = m_FactoryProject.CreateApplicationPlanningRoleAuthorizationObjectHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationPlanningRolePermission CreateApplicationPlanningRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationPlanningRolePermission obj = m_Root.Cache.GetObject(ID) as ApplicationPlanningRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationPlanningRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationPlanningRolePermissionHistories CreateApplicationPlanningRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningRolePermissionHistories coll = m_FactoryProject.CreateApplicationPlanningRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationPlanningRolePermissionHistory CreateApplicationPlanningRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningRolePermissionHistory obj = m_FactoryProject.CreateApplicationPlanningRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationPlanningRolePermissions CreateApplicationPlanningRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationPlanningRolePermissions obj = m_FactoryProject.CreateApplicationPlanningRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationPlanningRoleSetting CreateApplicationPlanningRoleSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationPlanningRoleSetting obj = m_Root.Cache.GetObject(ID) as ApplicationPlanningRoleSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationPlanningRoleSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationPlanningRoleSettingHistories CreateApplicationPlanningRoleSettingHistories(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningRoleSettingHistories coll = m_FactoryProject.CreateApplicationPlanningRoleSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationPlanningRoleSettingHistory CreateApplicationPlanningRoleSettingHistory(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningRoleSettingHistory obj = m_FactoryProject.CreateApplicationPlanningRoleSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationPlanningRoleSettings CreateApplicationPlanningRoleSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationPlanningRoleSettings obj = m_FactoryProject.CreateApplicationPlanningRoleSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationPlanningRoles CreateApplicationPlanningRoles(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationPlanningRoles obj = m_FactoryProject.CreateApplicationPlanningRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationPlanningUserPermission CreateApplicationPlanningUserPermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationPlanningUserPermission obj = m_Root.Cache.GetObject(ID) as ApplicationPlanningUserPermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationPlanningUserPermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationPlanningUserPermissionHistories CreateApplicationPlanningUserPermissionHistories(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningUserPermissionHistories coll = m_FactoryProject.CreateApplicationPlanningUserPermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationPlanningUserPermissionHistory CreateApplicationPlanningUserPermissionHistory(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningUserPermissionHistory obj = m_FactoryProject.CreateApplicationPlanningUserPermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationPlanningUserPermissions CreateApplicationPlanningUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationPlanningUserPermissions obj = m_FactoryProject.CreateApplicationPlanningUserPermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationPlanningUserSetting CreateApplicationPlanningUserSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationPlanningUserSetting obj = m_Root.Cache.GetObject(ID) as ApplicationPlanningUserSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationPlanningUserSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationPlanningUserSettingHistories CreateApplicationPlanningUserSettingHistories(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningUserSettingHistories coll = m_FactoryProject.CreateApplicationPlanningUserSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationPlanningUserSettingHistory CreateApplicationPlanningUserSettingHistory(Root root, DataObjectBase Parent)
        {
            ApplicationPlanningUserSettingHistory obj = m_FactoryProject.CreateApplicationPlanningUserSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationPlanningUserSettings CreateApplicationPlanningUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationPlanningUserSettings obj = m_FactoryProject.CreateApplicationPlanningUserSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationPlannings CreateApplicationPlannings(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationPlannings obj = m_FactoryProject.CreateApplicationPlannings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ApplicationReport CreateApplicationReport(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ApplicationReport obj = m_Root.Cache.GetObject(ID) as ApplicationReport;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateApplicationReport(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ApplicationReportHistories CreateApplicationReportHistories(Root root, DataObjectBase Parent)
        {
            ApplicationReportHistories coll = m_FactoryProject.CreateApplicationReportHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ApplicationReportHistory CreateApplicationReportHistory(Root root, DataObjectBase Parent)
        {
            ApplicationReportHistory obj = m_FactoryProject.CreateApplicationReportHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ApplicationReports CreateApplicationReports(DataObjectBase Parent, bool ReadOnly)
        {
            ApplicationReports obj = m_FactoryProject.CreateApplicationReports(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal AuthorizationObject CreateAuthorizationObject(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AuthorizationObject obj = m_Root.Cache.GetObject(ID) as AuthorizationObject;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateAuthorizationObject(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal AuthorizationObjectHistories CreateAuthorizationObjectHistories(Root root, DataObjectBase Parent)
        {
            AuthorizationObjectHistories coll = m_FactoryProject.CreateAuthorizationObjectHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal AuthorizationObjectHistory CreateAuthorizationObjectHistory(Root root, DataObjectBase Parent)
        {
            AuthorizationObjectHistory obj = m_FactoryProject.CreateAuthorizationObjectHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal AuthorizationObjectRepositoryRole CreateAuthorizationObjectRepositoryRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AuthorizationObjectRepositoryRole obj = m_Root.Cache.GetObject(ID) as AuthorizationObjectRepositoryRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateAuthorizationObjectRepositoryRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal AuthorizationObjectRepositoryRoleHistories CreateAuthorizationObjectRepositoryRoleHistories(Root root, DataObjectBase Parent)
        {
            AuthorizationObjectRepositoryRoleHistories coll = m_FactoryProject.CreateAuthorizationObjectRepositoryRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal AuthorizationObjectRepositoryRoleHistory CreateAuthorizationObjectRepositoryRoleHistory(Root root, DataObjectBase Parent)
        {
            AuthorizationObjectRepositoryRoleHistory obj = m_FactoryProject.CreateAuthorizationObjectRepositoryRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal AuthorizationObjectRepositoryRoles CreateAuthorizationObjectRepositoryRoles(DataObjectBase Parent, bool ReadOnly)
        {
            AuthorizationObjectRepositoryRoles obj = m_FactoryProject.CreateAuthorizationObjectRepositoryRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal AuthorizationObjectType CreateAuthorizationObjectType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AuthorizationObjectType obj = m_Root.Cache.GetObject(ID) as AuthorizationObjectType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateAuthorizationObjectType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal AuthorizationObjectTypes CreateAuthorizationObjectTypes(DataObjectBase Parent, bool ReadOnly)
        {
            AuthorizationObjectTypes obj = m_FactoryProject.CreateAuthorizationObjectTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal AuthorizationObjects CreateAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            AuthorizationObjects obj = m_FactoryProject.CreateAuthorizationObjects(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal AuthorizationSettingValue CreateAuthorizationSettingValue(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            AuthorizationSettingValue obj = m_Root.Cache.GetObject(ID) as AuthorizationSettingValue;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateAuthorizationSettingValue(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal AuthorizationSettingValueHistories CreateAuthorizationSettingValueHistories(Root root, DataObjectBase Parent)
        {
            AuthorizationSettingValueHistories coll = m_FactoryProject.CreateAuthorizationSettingValueHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal AuthorizationSettingValueHistory CreateAuthorizationSettingValueHistory(Root root, DataObjectBase Parent)
        {
            AuthorizationSettingValueHistory obj = m_FactoryProject.CreateAuthorizationSettingValueHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal AuthorizationSettingValues CreateAuthorizationSettingValues(DataObjectBase Parent, bool ReadOnly)
        {
            AuthorizationSettingValues obj = m_FactoryProject.CreateAuthorizationSettingValues(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal DatabaseAuthenticationType CreateDatabaseAuthenticationType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            DatabaseAuthenticationType obj = m_Root.Cache.GetObject(ID) as DatabaseAuthenticationType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateDatabaseAuthenticationType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal DatabaseAuthenticationTypes CreateDatabaseAuthenticationTypes(DataObjectBase Parent, bool ReadOnly)
        {
            DatabaseAuthenticationTypes obj = m_FactoryProject.CreateDatabaseAuthenticationTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal DatabaseProvider CreateDatabaseProvider(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            DatabaseProvider obj = m_Root.Cache.GetObject(ID) as DatabaseProvider;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateDatabaseProvider(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal DatabaseProviderAuthentication CreateDatabaseProviderAuthentication(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            DatabaseProviderAuthentication obj = m_Root.Cache.GetObject(ID) as DatabaseProviderAuthentication;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateDatabaseProviderAuthentication(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal DatabaseProviderAuthenticationHistories CreateDatabaseProviderAuthenticationHistories(Root root, DataObjectBase Parent)
        {
            DatabaseProviderAuthenticationHistories coll = m_FactoryProject.CreateDatabaseProviderAuthenticationHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal DatabaseProviderAuthenticationHistory CreateDatabaseProviderAuthenticationHistory(Root root, DataObjectBase Parent)
        {
            DatabaseProviderAuthenticationHistory obj = m_FactoryProject.CreateDatabaseProviderAuthenticationHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal DatabaseProviderAuthentications CreateDatabaseProviderAuthentications(DataObjectBase Parent, bool ReadOnly)
        {
            DatabaseProviderAuthentications obj = m_FactoryProject.CreateDatabaseProviderAuthentications(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal DatabaseProviderDataType CreateDatabaseProviderDataType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            DatabaseProviderDataType obj = m_Root.Cache.GetObject(ID) as DatabaseProviderDataType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateDatabaseProviderDataType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal DatabaseProviderDataTypeHistories CreateDatabaseProviderDataTypeHistories(Root root, DataObjectBase Parent)
        {
            DatabaseProviderDataTypeHistories coll = m_FactoryProject.CreateDatabaseProviderDataTypeHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal DatabaseProviderDataTypeHistory CreateDatabaseProviderDataTypeHistory(Root root, DataObjectBase Parent)
        {
            DatabaseProviderDataTypeHistory obj = m_FactoryProject.CreateDatabaseProviderDataTypeHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal DatabaseProviderDataTypes CreateDatabaseProviderDataTypes(DataObjectBase Parent, bool ReadOnly)
        {
            DatabaseProviderDataTypes obj = m_FactoryProject.CreateDatabaseProviderDataTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal DatabaseProviderHistories CreateDatabaseProviderHistories(Root root, DataObjectBase Parent)
        {
            DatabaseProviderHistories coll = m_FactoryProject.CreateDatabaseProviderHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal DatabaseProviderHistory CreateDatabaseProviderHistory(Root root, DataObjectBase Parent)
        {
            DatabaseProviderHistory obj = m_FactoryProject.CreateDatabaseProviderHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal DatabaseProviderType CreateDatabaseProviderType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            DatabaseProviderType obj = m_Root.Cache.GetObject(ID) as DatabaseProviderType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateDatabaseProviderType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal DatabaseProviderTypeHistories CreateDatabaseProviderTypeHistories(Root root, DataObjectBase Parent)
        {
            DatabaseProviderTypeHistories coll = m_FactoryProject.CreateDatabaseProviderTypeHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal DatabaseProviderTypeHistory CreateDatabaseProviderTypeHistory(Root root, DataObjectBase Parent)
        {
            DatabaseProviderTypeHistory obj = m_FactoryProject.CreateDatabaseProviderTypeHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal DatabaseProviderTypes CreateDatabaseProviderTypes(DataObjectBase Parent, bool ReadOnly)
        {
            DatabaseProviderTypes obj = m_FactoryProject.CreateDatabaseProviderTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal DatabaseProviders CreateDatabaseProviders(DataObjectBase Parent, bool ReadOnly)
        {
            DatabaseProviders obj = m_FactoryProject.CreateDatabaseProviders(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal MetaDataType CreateMetaDataType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            MetaDataType obj = m_Root.Cache.GetObject(ID) as MetaDataType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateMetaDataType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal MetaDataTypes CreateMetaDataTypes(DataObjectBase Parent, bool ReadOnly)
        {
            MetaDataTypes obj = m_FactoryProject.CreateMetaDataTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal MetaTableType CreateMetaTableType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            MetaTableType obj = m_Root.Cache.GetObject(ID) as MetaTableType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateMetaTableType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal MetaTableTypes CreateMetaTableTypes(DataObjectBase Parent, bool ReadOnly)
        {
            MetaTableTypes obj = m_FactoryProject.CreateMetaTableTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal Model CreateModel(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            Model obj = m_Root.Cache.GetObject(ID) as Model;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModel(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelApplicationView CreateModelApplicationView(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelApplicationView obj = m_Root.Cache.GetObject(ID) as ModelApplicationView;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelApplicationView(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelApplicationViewHistories CreateModelApplicationViewHistories(Root root, DataObjectBase Parent)
        {
            ModelApplicationViewHistories coll = m_FactoryProject.CreateModelApplicationViewHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelApplicationViewHistory CreateModelApplicationViewHistory(Root root, DataObjectBase Parent)
        {
            ModelApplicationViewHistory obj = m_FactoryProject.CreateModelApplicationViewHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelApplicationViews CreateModelApplicationViews(DataObjectBase Parent, bool ReadOnly)
        {
            ModelApplicationViews obj = m_FactoryProject.CreateModelApplicationViews(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelAttribute CreateModelAttribute(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelAttribute obj = m_Root.Cache.GetObject(ID) as ModelAttribute;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelAttribute(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelAttributeHistories CreateModelAttributeHistories(Root root, DataObjectBase Parent)
        {
            ModelAttributeHistories coll = m_FactoryProject.CreateModelAttributeHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelAttributeHistory CreateModelAttributeHistory(Root root, DataObjectBase Parent)
        {
            ModelAttributeHistory obj = m_FactoryProject.CreateModelAttributeHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelAttributeTable CreateModelAttributeTable(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelAttributeTable obj = m_Root.Cache.GetObject(ID) as ModelAttributeTable;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelAttributeTable(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelAttributeTableMap CreateModelAttributeTableMap(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelAttributeTableMap obj = m_Root.Cache.GetObject(ID) as ModelAttributeTableMap;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelAttributeTableMap(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelAttributeTableMaps CreateModelAttributeTableMaps(DataObjectBase Parent, bool ReadOnly)
        {
            ModelAttributeTableMaps obj = m_FactoryProject.CreateModelAttributeTableMaps(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelAttributeTables CreateModelAttributeTables(DataObjectBase Parent, bool ReadOnly)
        {
            ModelAttributeTables obj = m_FactoryProject.CreateModelAttributeTables(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelAttributes CreateModelAttributes(DataObjectBase Parent, bool ReadOnly)
        {
            ModelAttributes obj = m_FactoryProject.CreateModelAttributes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelCube CreateModelCube(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelCube obj = m_Root.Cache.GetObject(ID) as ModelCube;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelCube(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelCubeDimension CreateModelCubeDimension(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelCubeDimension obj = m_Root.Cache.GetObject(ID) as ModelCubeDimension;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelCubeDimension(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelCubeDimensionHistories CreateModelCubeDimensionHistories(Root root, DataObjectBase Parent)
        {
            ModelCubeDimensionHistories coll = m_FactoryProject.CreateModelCubeDimensionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelCubeDimensionHistory CreateModelCubeDimensionHistory(Root root, DataObjectBase Parent)
        {
            ModelCubeDimensionHistory obj = m_FactoryProject.CreateModelCubeDimensionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelCubeDimensions CreateModelCubeDimensions(DataObjectBase Parent, bool ReadOnly)
        {
            ModelCubeDimensions obj = m_FactoryProject.CreateModelCubeDimensions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelCubeHistories CreateModelCubeHistories(Root root, DataObjectBase Parent)
        {
            ModelCubeHistories coll = m_FactoryProject.CreateModelCubeHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelCubeHistory CreateModelCubeHistory(Root root, DataObjectBase Parent)
        {
            ModelCubeHistory obj = m_FactoryProject.CreateModelCubeHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelCubeRule CreateModelCubeRule(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelCubeRule obj = m_Root.Cache.GetObject(ID) as ModelCubeRule;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelCubeRule(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelCubeRuleHistories CreateModelCubeRuleHistories(Root root, DataObjectBase Parent)
        {
            ModelCubeRuleHistories coll = m_FactoryProject.CreateModelCubeRuleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelCubeRuleHistory CreateModelCubeRuleHistory(Root root, DataObjectBase Parent)
        {
            ModelCubeRuleHistory obj = m_FactoryProject.CreateModelCubeRuleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelCubeRules CreateModelCubeRules(DataObjectBase Parent, bool ReadOnly)
        {
            ModelCubeRules obj = m_FactoryProject.CreateModelCubeRules(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelCubeStep CreateModelCubeStep(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelCubeStep obj = m_Root.Cache.GetObject(ID) as ModelCubeStep;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelCubeStep(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelCubeStepHistories CreateModelCubeStepHistories(Root root, DataObjectBase Parent)
        {
            ModelCubeStepHistories coll = m_FactoryProject.CreateModelCubeStepHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelCubeStepHistory CreateModelCubeStepHistory(Root root, DataObjectBase Parent)
        {
            ModelCubeStepHistory obj = m_FactoryProject.CreateModelCubeStepHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelCubeSteps CreateModelCubeSteps(DataObjectBase Parent, bool ReadOnly)
        {
            ModelCubeSteps obj = m_FactoryProject.CreateModelCubeSteps(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelCubes CreateModelCubes(DataObjectBase Parent, bool ReadOnly)
        {
            ModelCubes obj = m_FactoryProject.CreateModelCubes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelDimension CreateModelDimension(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelDimension obj = m_Root.Cache.GetObject(ID) as ModelDimension;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelDimension(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelDimensionAttributeTable CreateModelDimensionAttributeTable(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelDimensionAttributeTable obj = m_Root.Cache.GetObject(ID) as ModelDimensionAttributeTable;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelDimensionAttributeTable(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelDimensionAttributeTableHistories CreateModelDimensionAttributeTableHistories(Root root, DataObjectBase Parent)
        {
            ModelDimensionAttributeTableHistories coll = m_FactoryProject.CreateModelDimensionAttributeTableHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelDimensionAttributeTableHistory CreateModelDimensionAttributeTableHistory(Root root, DataObjectBase Parent)
        {
            ModelDimensionAttributeTableHistory obj = m_FactoryProject.CreateModelDimensionAttributeTableHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelDimensionAttributeTableStep CreateModelDimensionAttributeTableStep(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelDimensionAttributeTableStep obj = m_Root.Cache.GetObject(ID) as ModelDimensionAttributeTableStep;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelDimensionAttributeTableStep(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelDimensionAttributeTableStepHistories CreateModelDimensionAttributeTableStepHistories(Root root, DataObjectBase Parent)
        {
            ModelDimensionAttributeTableStepHistories coll = m_FactoryProject.CreateModelDimensionAttributeTableStepHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelDimensionAttributeTableStepHistory CreateModelDimensionAttributeTableStepHistory(Root root, DataObjectBase Parent)
        {
            ModelDimensionAttributeTableStepHistory obj = m_FactoryProject.CreateModelDimensionAttributeTableStepHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelDimensionAttributeTableSteps CreateModelDimensionAttributeTableSteps(DataObjectBase Parent, bool ReadOnly)
        {
            ModelDimensionAttributeTableSteps obj = m_FactoryProject.CreateModelDimensionAttributeTableSteps(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelDimensionAttributeTables CreateModelDimensionAttributeTables(DataObjectBase Parent, bool ReadOnly)
        {
            ModelDimensionAttributeTables obj = m_FactoryProject.CreateModelDimensionAttributeTables(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelDimensionHistories CreateModelDimensionHistories(Root root, DataObjectBase Parent)
        {
            ModelDimensionHistories coll = m_FactoryProject.CreateModelDimensionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelDimensionHistory CreateModelDimensionHistory(Root root, DataObjectBase Parent)
        {
            ModelDimensionHistory obj = m_FactoryProject.CreateModelDimensionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelDimensionStep CreateModelDimensionStep(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelDimensionStep obj = m_Root.Cache.GetObject(ID) as ModelDimensionStep;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelDimensionStep(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelDimensionSteps CreateModelDimensionSteps(DataObjectBase Parent, bool ReadOnly)
        {
            ModelDimensionSteps obj = m_FactoryProject.CreateModelDimensionSteps(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelDimensionType CreateModelDimensionType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelDimensionType obj = m_Root.Cache.GetObject(ID) as ModelDimensionType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelDimensionType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelDimensionTypes CreateModelDimensionTypes(DataObjectBase Parent, bool ReadOnly)
        {
            ModelDimensionTypes obj = m_FactoryProject.CreateModelDimensionTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelDimensions CreateModelDimensions(DataObjectBase Parent, bool ReadOnly)
        {
            ModelDimensions obj = m_FactoryProject.CreateModelDimensions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelDocumentationExcel CreateModelDocumentationExcel(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelDocumentationExcel obj = m_Root.Cache.GetObject(ID) as ModelDocumentationExcel;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelDocumentationExcel(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelDocumentationExcelHistories CreateModelDocumentationExcelHistories(Root root, DataObjectBase Parent)
        {
            ModelDocumentationExcelHistories coll = m_FactoryProject.CreateModelDocumentationExcelHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelDocumentationExcelHistory CreateModelDocumentationExcelHistory(Root root, DataObjectBase Parent)
        {
            ModelDocumentationExcelHistory obj = m_FactoryProject.CreateModelDocumentationExcelHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelDocumentationExcelStep CreateModelDocumentationExcelStep(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelDocumentationExcelStep obj = m_Root.Cache.GetObject(ID) as ModelDocumentationExcelStep;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelDocumentationExcelStep(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelDocumentationExcelStepHistories CreateModelDocumentationExcelStepHistories(Root root, DataObjectBase Parent)
        {
            ModelDocumentationExcelStepHistories coll = m_FactoryProject.CreateModelDocumentationExcelStepHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelDocumentationExcelStepHistory CreateModelDocumentationExcelStepHistory(Root root, DataObjectBase Parent)
        {
            ModelDocumentationExcelStepHistory obj = m_FactoryProject.CreateModelDocumentationExcelStepHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelDocumentationExcelSteps CreateModelDocumentationExcelSteps(DataObjectBase Parent, bool ReadOnly)
        {
            ModelDocumentationExcelSteps obj = m_FactoryProject.CreateModelDocumentationExcelSteps(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelDocumentationExcels CreateModelDocumentationExcels(DataObjectBase Parent, bool ReadOnly)
        {
            ModelDocumentationExcels obj = m_FactoryProject.CreateModelDocumentationExcels(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelDocumentationWord CreateModelDocumentationWord(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelDocumentationWord obj = m_Root.Cache.GetObject(ID) as ModelDocumentationWord;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelDocumentationWord(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelDocumentationWordHistories CreateModelDocumentationWordHistories(Root root, DataObjectBase Parent)
        {
            ModelDocumentationWordHistories coll = m_FactoryProject.CreateModelDocumentationWordHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelDocumentationWordHistory CreateModelDocumentationWordHistory(Root root, DataObjectBase Parent)
        {
            ModelDocumentationWordHistory obj = m_FactoryProject.CreateModelDocumentationWordHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelDocumentationWords CreateModelDocumentationWords(DataObjectBase Parent, bool ReadOnly)
        {
            ModelDocumentationWords obj = m_FactoryProject.CreateModelDocumentationWords(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelField CreateModelField(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelField obj = m_Root.Cache.GetObject(ID) as ModelField;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelField(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelFields CreateModelFields(DataObjectBase Parent, bool ReadOnly)
        {
            ModelFields obj = m_FactoryProject.CreateModelFields(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelHistories CreateModelHistories(Root root, DataObjectBase Parent)
        {
            ModelHistories coll = m_FactoryProject.CreateModelHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelHistory CreateModelHistory(Root root, DataObjectBase Parent)
        {
            ModelHistory obj = m_FactoryProject.CreateModelHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelImportExport CreateModelImportExport(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelImportExport obj = m_Root.Cache.GetObject(ID) as ModelImportExport;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelImportExport(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelImportExportColumn CreateModelImportExportColumn(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelImportExportColumn obj = m_Root.Cache.GetObject(ID) as ModelImportExportColumn;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelImportExportColumn(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelImportExportColumns CreateModelImportExportColumns(DataObjectBase Parent, bool ReadOnly)
        {
            ModelImportExportColumns obj = m_FactoryProject.CreateModelImportExportColumns(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelImportExportHistories CreateModelImportExportHistories(Root root, DataObjectBase Parent)
        {
            ModelImportExportHistories coll = m_FactoryProject.CreateModelImportExportHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelImportExportHistory CreateModelImportExportHistory(Root root, DataObjectBase Parent)
        {
            ModelImportExportHistory obj = m_FactoryProject.CreateModelImportExportHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelImportExports CreateModelImportExports(DataObjectBase Parent, bool ReadOnly)
        {
            ModelImportExports obj = m_FactoryProject.CreateModelImportExports(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelMember CreateModelMember(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelMember obj = m_Root.Cache.GetObject(ID) as ModelMember;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelMember(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelMemberAttributeValue CreateModelMemberAttributeValue(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelMemberAttributeValue obj = m_Root.Cache.GetObject(ID) as ModelMemberAttributeValue;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelMemberAttributeValue(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelMemberAttributeValueHistories CreateModelMemberAttributeValueHistories(Root root, DataObjectBase Parent)
        {
            ModelMemberAttributeValueHistories coll = m_FactoryProject.CreateModelMemberAttributeValueHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelMemberAttributeValueHistory CreateModelMemberAttributeValueHistory(Root root, DataObjectBase Parent)
        {
            ModelMemberAttributeValueHistory obj = m_FactoryProject.CreateModelMemberAttributeValueHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelMemberAttributeValues CreateModelMemberAttributeValues(DataObjectBase Parent, bool ReadOnly)
        {
            ModelMemberAttributeValues obj = m_FactoryProject.CreateModelMemberAttributeValues(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelMemberHistories CreateModelMemberHistories(Root root, DataObjectBase Parent)
        {
            ModelMemberHistories coll = m_FactoryProject.CreateModelMemberHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelMemberHistory CreateModelMemberHistory(Root root, DataObjectBase Parent)
        {
            ModelMemberHistory obj = m_FactoryProject.CreateModelMemberHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelMemberRelation CreateModelMemberRelation(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelMemberRelation obj = m_Root.Cache.GetObject(ID) as ModelMemberRelation;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelMemberRelation(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelMemberRelationHistories CreateModelMemberRelationHistories(Root root, DataObjectBase Parent)
        {
            ModelMemberRelationHistories coll = m_FactoryProject.CreateModelMemberRelationHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelMemberRelationHistory CreateModelMemberRelationHistory(Root root, DataObjectBase Parent)
        {
            ModelMemberRelationHistory obj = m_FactoryProject.CreateModelMemberRelationHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelMembers CreateModelMembers(DataObjectBase Parent, bool ReadOnly)
        {
            ModelMembers obj = m_FactoryProject.CreateModelMembers(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelParameterFile CreateModelParameterFile(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelParameterFile obj = m_Root.Cache.GetObject(ID) as ModelParameterFile;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelParameterFile(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelParameterFileHistories CreateModelParameterFileHistories(Root root, DataObjectBase Parent)
        {
            ModelParameterFileHistories coll = m_FactoryProject.CreateModelParameterFileHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelParameterFileHistory CreateModelParameterFileHistory(Root root, DataObjectBase Parent)
        {
            ModelParameterFileHistory obj = m_FactoryProject.CreateModelParameterFileHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelParameterFiles CreateModelParameterFiles(DataObjectBase Parent, bool ReadOnly)
        {
            ModelParameterFiles obj = m_FactoryProject.CreateModelParameterFiles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelPreferredRole CreateModelPreferredRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelPreferredRole obj = m_Root.Cache.GetObject(ID) as ModelPreferredRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelPreferredRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelPreferredRoleHistories CreateModelPreferredRoleHistories(Root root, DataObjectBase Parent)
        {
            ModelPreferredRoleHistories coll = m_FactoryProject.CreateModelPreferredRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelPreferredRoleHistory CreateModelPreferredRoleHistory(Root root, DataObjectBase Parent)
        {
            ModelPreferredRoleHistory obj = m_FactoryProject.CreateModelPreferredRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelPreferredRoles CreateModelPreferredRoles(DataObjectBase Parent, bool ReadOnly)
        {
            ModelPreferredRoles obj = m_FactoryProject.CreateModelPreferredRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelRegisterredRolePermission CreateModelRegisterredRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelRegisterredRolePermission obj = m_Root.Cache.GetObject(ID) as ModelRegisterredRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelRegisterredRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelRegisterredRolePermissionHistories CreateModelRegisterredRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            ModelRegisterredRolePermissionHistories coll = m_FactoryProject.CreateModelRegisterredRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelRegisterredRolePermissionHistory CreateModelRegisterredRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            ModelRegisterredRolePermissionHistory obj = m_FactoryProject.CreateModelRegisterredRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelRegisterredRolePermissions CreateModelRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ModelRegisterredRolePermissions obj = m_FactoryProject.CreateModelRegisterredRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelReplication CreateModelReplication(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelReplication obj = m_Root.Cache.GetObject(ID) as ModelReplication;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelReplication(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelReplicationHistories CreateModelReplicationHistories(Root root, DataObjectBase Parent)
        {
            ModelReplicationHistories coll = m_FactoryProject.CreateModelReplicationHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelReplicationHistory CreateModelReplicationHistory(Root root, DataObjectBase Parent)
        {
            ModelReplicationHistory obj = m_FactoryProject.CreateModelReplicationHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelReplicationItem CreateModelReplicationItem(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelReplicationItem obj = m_Root.Cache.GetObject(ID) as ModelReplicationItem;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelReplicationItem(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelReplicationItemParameter CreateModelReplicationItemParameter(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelReplicationItemParameter obj = m_Root.Cache.GetObject(ID) as ModelReplicationItemParameter;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelReplicationItemParameter(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelReplicationItemParameterHistories CreateModelReplicationItemParameterHistories(Root root, DataObjectBase Parent)
        {
            ModelReplicationItemParameterHistories coll = m_FactoryProject.CreateModelReplicationItemParameterHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelReplicationItemParameterHistory CreateModelReplicationItemParameterHistory(Root root, DataObjectBase Parent)
        {
            ModelReplicationItemParameterHistory obj = m_FactoryProject.CreateModelReplicationItemParameterHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelReplicationItemType CreateModelReplicationItemType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelReplicationItemType obj = m_Root.Cache.GetObject(ID) as ModelReplicationItemType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelReplicationItemType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelReplicationItemTypes CreateModelReplicationItemTypes(DataObjectBase Parent, bool ReadOnly)
        {
            ModelReplicationItemTypes obj = m_FactoryProject.CreateModelReplicationItemTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelReplicationItems CreateModelReplicationItems(DataObjectBase Parent, bool ReadOnly)
        {
            ModelReplicationItems obj = m_FactoryProject.CreateModelReplicationItems(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelReplicationVariable CreateModelReplicationVariable(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelReplicationVariable obj = m_Root.Cache.GetObject(ID) as ModelReplicationVariable;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelReplicationVariable(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelReplicationVariableHistories CreateModelReplicationVariableHistories(Root root, DataObjectBase Parent)
        {
            ModelReplicationVariableHistories coll = m_FactoryProject.CreateModelReplicationVariableHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelReplicationVariableHistory CreateModelReplicationVariableHistory(Root root, DataObjectBase Parent)
        {
            ModelReplicationVariableHistory obj = m_FactoryProject.CreateModelReplicationVariableHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelReplicationVariableSet CreateModelReplicationVariableSet(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelReplicationVariableSet obj = m_Root.Cache.GetObject(ID) as ModelReplicationVariableSet;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelReplicationVariableSet(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelReplicationVariableSetHistories CreateModelReplicationVariableSetHistories(Root root, DataObjectBase Parent)
        {
            ModelReplicationVariableSetHistories coll = m_FactoryProject.CreateModelReplicationVariableSetHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelReplicationVariableSetHistory CreateModelReplicationVariableSetHistory(Root root, DataObjectBase Parent)
        {
            ModelReplicationVariableSetHistory obj = m_FactoryProject.CreateModelReplicationVariableSetHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelReplicationVariableSets CreateModelReplicationVariableSets(DataObjectBase Parent, bool ReadOnly)
        {
            ModelReplicationVariableSets obj = m_FactoryProject.CreateModelReplicationVariableSets(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelReplicationVariables CreateModelReplicationVariables(DataObjectBase Parent, bool ReadOnly)
        {
            ModelReplicationVariables obj = m_FactoryProject.CreateModelReplicationVariables(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelReplications CreateModelReplications(DataObjectBase Parent, bool ReadOnly)
        {
            ModelReplications obj = m_FactoryProject.CreateModelReplications(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelRole CreateModelRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelRole obj = m_Root.Cache.GetObject(ID) as ModelRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelRoleAuthorizationObject CreateModelRoleAuthorizationObject(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelRoleAuthorizationObject obj = m_Root.Cache.GetObject(ID) as ModelRoleAuthorizationObject;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelRoleAuthorizationObject(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelRoleAuthorizationObjectHistories CreateModelRoleAuthorizationObjectHistories(Root root, DataObjectBase Parent)
        {
            ModelRoleAuthorizationObjectHistories coll = m_FactoryProject.CreateModelRoleAuthorizationObjectHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelRoleAuthorizationObjectHistory CreateModelRoleAuthorizationObjectHistory(Root root, DataObjectBase Parent)
        {
            ModelRoleAuthorizationObjectHistory obj = m_FactoryProject.CreateModelRoleAuthorizationObjectHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelRoleAuthorizationObjects CreateModelRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            ModelRoleAuthorizationObjects obj = m_FactoryProject.CreateModelRoleAuthorizationObjects(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelRoleHistories CreateModelRoleHistories(Root root, DataObjectBase Parent)
        {
            ModelRoleHistories coll = m_FactoryProject.CreateModelRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelRoleHistory CreateModelRoleHistory(Root root, DataObjectBase Parent)
        {
            ModelRoleHistory obj = m_FactoryProject.CreateModelRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelRolePermission CreateModelRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelRolePermission obj = m_Root.Cache.GetObject(ID) as ModelRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelRolePermissionHistories CreateModelRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            ModelRolePermissionHistories coll = m_FactoryProject.CreateModelRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelRolePermissionHistory CreateModelRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            ModelRolePermissionHistory obj = m_FactoryProject.CreateModelRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelRolePermissions CreateModelRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ModelRolePermissions obj = m_FactoryProject.CreateModelRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelRoleSetting CreateModelRoleSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelRoleSetting obj = m_Root.Cache.GetObject(ID) as ModelRoleSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelRoleSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelRoleSettingHistories CreateModelRoleSettingHistories(Root root, DataObjectBase Parent)
        {
            ModelRoleSettingHistories coll = m_FactoryProject.CreateModelRoleSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelRoleSettingHistory CreateModelRoleSettingHistory(Root root, DataObjectBase Parent)
        {
            ModelRoleSettingHistory obj = m_FactoryProject.CreateModelRoleSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelRoleSettings CreateModelRoleSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ModelRoleSettings obj = m_FactoryProject.CreateModelRoleSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelRoles CreateModelRoles(DataObjectBase Parent, bool ReadOnly)
        {
            ModelRoles obj = m_FactoryProject.CreateModelRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelRule CreateModelRule(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelRule obj = m_Root.Cache.GetObject(ID) as ModelRule;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelRule(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelRuleGroup CreateModelRuleGroup(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelRuleGroup obj = m_Root.Cache.GetObject(ID) as ModelRuleGroup;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelRuleGroup(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelRuleGroupHistories CreateModelRuleGroupHistories(Root root, DataObjectBase Parent)
        {
            ModelRuleGroupHistories coll = m_FactoryProject.CreateModelRuleGroupHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelRuleGroupHistory CreateModelRuleGroupHistory(Root root, DataObjectBase Parent)
        {
            ModelRuleGroupHistory obj = m_FactoryProject.CreateModelRuleGroupHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelRuleGroups CreateModelRuleGroups(DataObjectBase Parent, bool ReadOnly)
        {
            ModelRuleGroups obj = m_FactoryProject.CreateModelRuleGroups(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelRuleHistories CreateModelRuleHistories(Root root, DataObjectBase Parent)
        {
            ModelRuleHistories coll = m_FactoryProject.CreateModelRuleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelRuleHistory CreateModelRuleHistory(Root root, DataObjectBase Parent)
        {
            ModelRuleHistory obj = m_FactoryProject.CreateModelRuleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelRuleParameter CreateModelRuleParameter(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelRuleParameter obj = m_Root.Cache.GetObject(ID) as ModelRuleParameter;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelRuleParameter(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelRuleParameterHistories CreateModelRuleParameterHistories(Root root, DataObjectBase Parent)
        {
            ModelRuleParameterHistories coll = m_FactoryProject.CreateModelRuleParameterHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelRuleParameterHistory CreateModelRuleParameterHistory(Root root, DataObjectBase Parent)
        {
            ModelRuleParameterHistory obj = m_FactoryProject.CreateModelRuleParameterHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelRuleParameters CreateModelRuleParameters(DataObjectBase Parent, bool ReadOnly)
        {
            ModelRuleParameters obj = m_FactoryProject.CreateModelRuleParameters(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelRules CreateModelRules(DataObjectBase Parent, bool ReadOnly)
        {
            ModelRules obj = m_FactoryProject.CreateModelRules(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelSQLList CreateModelSQLList(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelSQLList obj = m_Root.Cache.GetObject(ID) as ModelSQLList;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelSQLList(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelSQLListHistories CreateModelSQLListHistories(Root root, DataObjectBase Parent)
        {
            ModelSQLListHistories coll = m_FactoryProject.CreateModelSQLListHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelSQLListHistory CreateModelSQLListHistory(Root root, DataObjectBase Parent)
        {
            ModelSQLListHistory obj = m_FactoryProject.CreateModelSQLListHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelSQLLists CreateModelSQLLists(DataObjectBase Parent, bool ReadOnly)
        {
            ModelSQLLists obj = m_FactoryProject.CreateModelSQLLists(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelScript CreateModelScript(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelScript obj = m_Root.Cache.GetObject(ID) as ModelScript;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelScript(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelScriptHistories CreateModelScriptHistories(Root root, DataObjectBase Parent)
        {
            ModelScriptHistories coll = m_FactoryProject.CreateModelScriptHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelScriptHistory CreateModelScriptHistory(Root root, DataObjectBase Parent)
        {
            ModelScriptHistory obj = m_FactoryProject.CreateModelScriptHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelScriptParameter CreateModelScriptParameter(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelScriptParameter obj = m_Root.Cache.GetObject(ID) as ModelScriptParameter;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelScriptParameter(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelScriptParameterHistories CreateModelScriptParameterHistories(Root root, DataObjectBase Parent)
        {
            ModelScriptParameterHistories coll = m_FactoryProject.CreateModelScriptParameterHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelScriptParameterHistory CreateModelScriptParameterHistory(Root root, DataObjectBase Parent)
        {
            ModelScriptParameterHistory obj = m_FactoryProject.CreateModelScriptParameterHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelScriptParameters CreateModelScriptParameters(DataObjectBase Parent, bool ReadOnly)
        {
            ModelScriptParameters obj = m_FactoryProject.CreateModelScriptParameters(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelScripts CreateModelScripts(DataObjectBase Parent, bool ReadOnly)
        {
            ModelScripts obj = m_FactoryProject.CreateModelScripts(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelSet CreateModelSet(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelSet obj = m_Root.Cache.GetObject(ID) as ModelSet;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelSet(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelSetHistories CreateModelSetHistories(Root root, DataObjectBase Parent)
        {
            ModelSetHistories coll = m_FactoryProject.CreateModelSetHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelSetHistory CreateModelSetHistory(Root root, DataObjectBase Parent)
        {
            ModelSetHistory obj = m_FactoryProject.CreateModelSetHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelSetMember CreateModelSetMember(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelSetMember obj = m_Root.Cache.GetObject(ID) as ModelSetMember;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelSetMember(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelSetMemberHistories CreateModelSetMemberHistories(Root root, DataObjectBase Parent)
        {
            ModelSetMemberHistories coll = m_FactoryProject.CreateModelSetMemberHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelSetMemberHistory CreateModelSetMemberHistory(Root root, DataObjectBase Parent)
        {
            ModelSetMemberHistory obj = m_FactoryProject.CreateModelSetMemberHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelSetStep CreateModelSetStep(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelSetStep obj = m_Root.Cache.GetObject(ID) as ModelSetStep;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelSetStep(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelSetStepHistories CreateModelSetStepHistories(Root root, DataObjectBase Parent)
        {
            ModelSetStepHistories coll = m_FactoryProject.CreateModelSetStepHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelSetStepHistory CreateModelSetStepHistory(Root root, DataObjectBase Parent)
        {
            ModelSetStepHistory obj = m_FactoryProject.CreateModelSetStepHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelSetSteps CreateModelSetSteps(DataObjectBase Parent, bool ReadOnly)
        {
            ModelSetSteps obj = m_FactoryProject.CreateModelSetSteps(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelSets CreateModelSets(DataObjectBase Parent, bool ReadOnly)
        {
            ModelSets obj = m_FactoryProject.CreateModelSets(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelStoredProcedure CreateModelStoredProcedure(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelStoredProcedure obj = m_Root.Cache.GetObject(ID) as ModelStoredProcedure;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelStoredProcedure(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelStoredProcedureHistories CreateModelStoredProcedureHistories(Root root, DataObjectBase Parent)
        {
            ModelStoredProcedureHistories coll = m_FactoryProject.CreateModelStoredProcedureHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelStoredProcedureHistory CreateModelStoredProcedureHistory(Root root, DataObjectBase Parent)
        {
            ModelStoredProcedureHistory obj = m_FactoryProject.CreateModelStoredProcedureHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelStoredProcedureParameter CreateModelStoredProcedureParameter(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelStoredProcedureParameter obj = m_Root.Cache.GetObject(ID) as ModelStoredProcedureParameter;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelStoredProcedureParameter(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelStoredProcedureParameterHistories CreateModelStoredProcedureParameterHistories(Root root, DataObjectBase Parent)
        {
            ModelStoredProcedureParameterHistories coll = m_FactoryProject.CreateModelStoredProcedureParameterHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelStoredProcedureParameterHistory CreateModelStoredProcedureParameterHistory(Root root, DataObjectBase Parent)
        {
            ModelStoredProcedureParameterHistory obj = m_FactoryProject.CreateModelStoredProcedureParameterHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelStoredProcedureParameters CreateModelStoredProcedureParameters(DataObjectBase Parent, bool ReadOnly)
        {
            ModelStoredProcedureParameters obj = m_FactoryProject.CreateModelStoredProcedureParameters(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelStoredProcedures CreateModelStoredProcedures(DataObjectBase Parent, bool ReadOnly)
        {
            ModelStoredProcedures obj = m_FactoryProject.CreateModelStoredProcedures(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelSubcube CreateModelSubcube(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelSubcube obj = m_Root.Cache.GetObject(ID) as ModelSubcube;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelSubcube(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelSubcubeHistories CreateModelSubcubeHistories(Root root, DataObjectBase Parent)
        {
            ModelSubcubeHistories coll = m_FactoryProject.CreateModelSubcubeHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelSubcubeHistory CreateModelSubcubeHistory(Root root, DataObjectBase Parent)
        {
            ModelSubcubeHistory obj = m_FactoryProject.CreateModelSubcubeHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelSubcubeStep CreateModelSubcubeStep(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelSubcubeStep obj = m_Root.Cache.GetObject(ID) as ModelSubcubeStep;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelSubcubeStep(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelSubcubeStepHistories CreateModelSubcubeStepHistories(Root root, DataObjectBase Parent)
        {
            ModelSubcubeStepHistories coll = m_FactoryProject.CreateModelSubcubeStepHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelSubcubeStepHistory CreateModelSubcubeStepHistory(Root root, DataObjectBase Parent)
        {
            ModelSubcubeStepHistory obj = m_FactoryProject.CreateModelSubcubeStepHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelSubcubeSteps CreateModelSubcubeSteps(DataObjectBase Parent, bool ReadOnly)
        {
            ModelSubcubeSteps obj = m_FactoryProject.CreateModelSubcubeSteps(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelSubcubes CreateModelSubcubes(DataObjectBase Parent, bool ReadOnly)
        {
            ModelSubcubes obj = m_FactoryProject.CreateModelSubcubes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelTable CreateModelTable(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelTable obj = m_Root.Cache.GetObject(ID) as ModelTable;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelTable(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelTableHistories CreateModelTableHistories(Root root, DataObjectBase Parent)
        {
            ModelTableHistories coll = m_FactoryProject.CreateModelTableHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelTableHistory CreateModelTableHistory(Root root, DataObjectBase Parent)
        {
            ModelTableHistory obj = m_FactoryProject.CreateModelTableHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelTables CreateModelTables(DataObjectBase Parent, bool ReadOnly)
        {
            ModelTables obj = m_FactoryProject.CreateModelTables(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelUserPermission CreateModelUserPermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelUserPermission obj = m_Root.Cache.GetObject(ID) as ModelUserPermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelUserPermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelUserPermissionHistories CreateModelUserPermissionHistories(Root root, DataObjectBase Parent)
        {
            ModelUserPermissionHistories coll = m_FactoryProject.CreateModelUserPermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelUserPermissionHistory CreateModelUserPermissionHistory(Root root, DataObjectBase Parent)
        {
            ModelUserPermissionHistory obj = m_FactoryProject.CreateModelUserPermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelUserPermissions CreateModelUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ModelUserPermissions obj = m_FactoryProject.CreateModelUserPermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelUserSetting CreateModelUserSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelUserSetting obj = m_Root.Cache.GetObject(ID) as ModelUserSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelUserSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelUserSettingHistories CreateModelUserSettingHistories(Root root, DataObjectBase Parent)
        {
            ModelUserSettingHistories coll = m_FactoryProject.CreateModelUserSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelUserSettingHistory CreateModelUserSettingHistory(Root root, DataObjectBase Parent)
        {
            ModelUserSettingHistory obj = m_FactoryProject.CreateModelUserSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelUserSettings CreateModelUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ModelUserSettings obj = m_FactoryProject.CreateModelUserSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ModelView CreateModelView(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ModelView obj = m_Root.Cache.GetObject(ID) as ModelView;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateModelView(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ModelViewHistories CreateModelViewHistories(Root root, DataObjectBase Parent)
        {
            ModelViewHistories coll = m_FactoryProject.CreateModelViewHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ModelViewHistory CreateModelViewHistory(Root root, DataObjectBase Parent)
        {
            ModelViewHistory obj = m_FactoryProject.CreateModelViewHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ModelViews CreateModelViews(DataObjectBase Parent, bool ReadOnly)
        {
            ModelViews obj = m_FactoryProject.CreateModelViews(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal Models CreateModels(DataObjectBase Parent, bool ReadOnly)
        {
            Models obj = m_FactoryProject.CreateModels(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal Permission CreatePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            Permission obj = m_Root.Cache.GetObject(ID) as Permission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreatePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal PermissionHistories CreatePermissionHistories(Root root, DataObjectBase Parent)
        {
            PermissionHistories coll = m_FactoryProject.CreatePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal PermissionHistory CreatePermissionHistory(Root root, DataObjectBase Parent)
        {
            PermissionHistory obj = m_FactoryProject.CreatePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal PermissionType CreatePermissionType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            PermissionType obj = m_Root.Cache.GetObject(ID) as PermissionType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreatePermissionType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal PermissionTypes CreatePermissionTypes(DataObjectBase Parent, bool ReadOnly)
        {
            PermissionTypes obj = m_FactoryProject.CreatePermissionTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal Permissions CreatePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            Permissions obj = m_FactoryProject.CreatePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal Project CreateProject(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            Project obj = m_Root.Cache.GetObject(ID) as Project;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProject(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectAlias CreateProjectAlias(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectAlias obj = m_Root.Cache.GetObject(ID) as ProjectAlias;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectAlias(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectAliasHistories CreateProjectAliasHistories(Root root, DataObjectBase Parent)
        {
            ProjectAliasHistories coll = m_FactoryProject.CreateProjectAliasHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectAliasHistory CreateProjectAliasHistory(Root root, DataObjectBase Parent)
        {
            ProjectAliasHistory obj = m_FactoryProject.CreateProjectAliasHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectAliass CreateProjectAliass(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectAliass obj = m_FactoryProject.CreateProjectAliass(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectCacheType CreateProjectCacheType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectCacheType obj = m_Root.Cache.GetObject(ID) as ProjectCacheType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectCacheType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectCacheTypes CreateProjectCacheTypes(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectCacheTypes obj = m_FactoryProject.CreateProjectCacheTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectCalculation CreateProjectCalculation(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectCalculation obj = m_Root.Cache.GetObject(ID) as ProjectCalculation;
            if (obj == null)
            {
                obj = (m_FactoryList != null ? m_FactoryList.CreateProjectCalculation(Parent, ReadOnly) : m_FactoryProject.CreateProjectCalculation(Parent, ReadOnly));
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectCalculationHistories CreateProjectCalculationHistories(Root root, DataObjectBase Parent)
        {
            ProjectCalculationHistories coll = m_FactoryProject.CreateProjectCalculationHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectCalculationHistory CreateProjectCalculationHistory(Root root, DataObjectBase Parent)
        {
            ProjectCalculationHistory obj = m_FactoryProject.CreateProjectCalculationHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectCalculations CreateProjectCalculations(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectCalculations obj = (m_FactoryList != null ? m_FactoryList.CreateProjectCalculations(Parent, ReadOnly) : m_FactoryProject.CreateProjectCalculations(Parent, ReadOnly));
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectCommand CreateProjectCommand(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectCommand obj = m_Root.Cache.GetObject(ID) as ProjectCommand;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectCommand(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectCommandHistories CreateProjectCommandHistories(Root root, DataObjectBase Parent)
        {
            ProjectCommandHistories coll = m_FactoryProject.CreateProjectCommandHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectCommandHistory CreateProjectCommandHistory(Root root, DataObjectBase Parent)
        {
            ProjectCommandHistory obj = m_FactoryProject.CreateProjectCommandHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectCommands CreateProjectCommands(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectCommands obj = m_FactoryProject.CreateProjectCommands(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectConsolidation CreateProjectConsolidation(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectConsolidation obj = m_Root.Cache.GetObject(ID) as ProjectConsolidation;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectConsolidation(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectConsolidationHistories CreateProjectConsolidationHistories(Root root, DataObjectBase Parent)
        {
            ProjectConsolidationHistories coll = m_FactoryProject.CreateProjectConsolidationHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectConsolidationHistory CreateProjectConsolidationHistory(Root root, DataObjectBase Parent)
        {
            ProjectConsolidationHistory obj = m_FactoryProject.CreateProjectConsolidationHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectConsolidations CreateProjectConsolidations(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectConsolidations obj = m_FactoryProject.CreateProjectConsolidations(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectContent CreateProjectContent(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectContent obj = m_Root.Cache.GetObject(ID) as ProjectContent;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectContent(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectContentUpdate CreateProjectContentUpdate(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectContentUpdate obj = m_Root.Cache.GetObject(ID) as ProjectContentUpdate;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectContentUpdate(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectContentUpdates CreateProjectContentUpdates(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectContentUpdates obj = m_FactoryProject.CreateProjectContentUpdates(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectContents CreateProjectContents(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectContents obj = m_FactoryProject.CreateProjectContents(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectCubeAttribute CreateProjectCubeAttribute(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectCubeAttribute obj = m_Root.Cache.GetObject(ID) as ProjectCubeAttribute;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectCubeAttribute(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectCubeAttributeHistories CreateProjectCubeAttributeHistories(Root root, DataObjectBase Parent)
        {
            ProjectCubeAttributeHistories coll = m_FactoryProject.CreateProjectCubeAttributeHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectCubeAttributeHistory CreateProjectCubeAttributeHistory(Root root, DataObjectBase Parent)
        {
            ProjectCubeAttributeHistory obj = m_FactoryProject.CreateProjectCubeAttributeHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectCubeAttributes CreateProjectCubeAttributes(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectCubeAttributes obj = m_FactoryProject.CreateProjectCubeAttributes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectDataSource CreateProjectDataSource(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectDataSource obj = m_Root.Cache.GetObject(ID) as ProjectDataSource;
            if (obj == null)
            {
                obj = (m_FactoryDatabaseSource != null ? m_FactoryDatabaseSource.CreateProjectDataSource(Parent, ReadOnly) : m_FactoryProject.CreateProjectDataSource(Parent, ReadOnly));
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectDataSource CreateProjectDataSource(System.Guid ID, System.Guid IDType, DataCollectionBase Parent, bool ReadOnly)
        {
            return CreateProjectDataSource(ID, Parent, ReadOnly);
        }
        internal ProjectDataSourceSetting CreateProjectDataSourceSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectDataSourceSetting obj = m_Root.Cache.GetObject(ID) as ProjectDataSourceSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectDataSourceSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectDataSourceSettingHistories CreateProjectDataSourceSettingHistories(Root root, DataObjectBase Parent)
        {
            ProjectDataSourceSettingHistories coll = m_FactoryProject.CreateProjectDataSourceSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectDataSourceSettingHistory CreateProjectDataSourceSettingHistory(Root root, DataObjectBase Parent)
        {
            ProjectDataSourceSettingHistory obj = m_FactoryProject.CreateProjectDataSourceSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectDataSourceSettings CreateProjectDataSourceSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectDataSourceSettings obj = m_FactoryProject.CreateProjectDataSourceSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectDataSources CreateProjectDataSources(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectDataSources obj = (m_FactoryDatabaseSource != null ? m_FactoryDatabaseSource.CreateProjectDataSources(Parent, ReadOnly) : m_FactoryProject.CreateProjectDataSources(Parent, ReadOnly));
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectDimensionAttribute CreateProjectDimensionAttribute(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectDimensionAttribute obj = m_Root.Cache.GetObject(ID) as ProjectDimensionAttribute;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectDimensionAttribute(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectDimensionAttributeHistories CreateProjectDimensionAttributeHistories(Root root, DataObjectBase Parent)
        {
            ProjectDimensionAttributeHistories coll = m_FactoryProject.CreateProjectDimensionAttributeHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectDimensionAttributeHistory CreateProjectDimensionAttributeHistory(Root root, DataObjectBase Parent)
        {
            ProjectDimensionAttributeHistory obj = m_FactoryProject.CreateProjectDimensionAttributeHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectDimensionAttributes CreateProjectDimensionAttributes(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectDimensionAttributes obj = m_FactoryProject.CreateProjectDimensionAttributes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectHistories CreateProjectHistories(Root root, DataObjectBase Parent)
        {
            ProjectHistories coll = m_FactoryProject.CreateProjectHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectHistory CreateProjectHistory(Root root, DataObjectBase Parent)
        {
            ProjectHistory obj = m_FactoryProject.CreateProjectHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectLanguage CreateProjectLanguage(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectLanguage obj = m_Root.Cache.GetObject(ID) as ProjectLanguage;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectLanguage(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectLanguageHistories CreateProjectLanguageHistories(Root root, DataObjectBase Parent)
        {
            ProjectLanguageHistories coll = m_FactoryProject.CreateProjectLanguageHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectLanguageHistory CreateProjectLanguageHistory(Root root, DataObjectBase Parent)
        {
            ProjectLanguageHistory obj = m_FactoryProject.CreateProjectLanguageHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectLanguages CreateProjectLanguages(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectLanguages obj = m_FactoryProject.CreateProjectLanguages(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectList CreateProjectList(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectList obj = m_Root.Cache.GetObject(ID) as ProjectList;
            if (obj == null)
            {
                obj = (m_FactoryList != null ? m_FactoryList.CreateProjectList(Parent, Guid.Empty, ReadOnly) : m_FactoryProject.CreateProjectList(Parent, ReadOnly));
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectList CreateProjectList(System.Guid ID, System.Guid IDType, DataCollectionBase Parent, bool ReadOnly)
        {
            return CreateProjectList(ID, Parent, ReadOnly);
        }
        internal ProjectListHistories CreateProjectListHistories(Root root, DataObjectBase Parent)
        {
            ProjectListHistories coll = m_FactoryProject.CreateProjectListHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectListHistory CreateProjectListHistory(Root root, DataObjectBase Parent)
        {
            ProjectListHistory obj = m_FactoryProject.CreateProjectListHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectListType CreateProjectListType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectListType obj = m_Root.Cache.GetObject(ID) as ProjectListType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectListType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectListTypes CreateProjectListTypes(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectListTypes obj = m_FactoryProject.CreateProjectListTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectLists CreateProjectLists(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectLists obj = (m_FactoryList != null ? m_FactoryList.CreateProjectLists(Parent, ReadOnly) : m_FactoryProject.CreateProjectLists(Parent, ReadOnly));
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectMediaType CreateProjectMediaType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectMediaType obj = m_Root.Cache.GetObject(ID) as ProjectMediaType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectMediaType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectMediaTypes CreateProjectMediaTypes(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectMediaTypes obj = m_FactoryProject.CreateProjectMediaTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectPreferredRole CreateProjectPreferredRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectPreferredRole obj = m_Root.Cache.GetObject(ID) as ProjectPreferredRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectPreferredRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectPreferredRoleHistories CreateProjectPreferredRoleHistories(Root root, DataObjectBase Parent)
        {
            ProjectPreferredRoleHistories coll = m_FactoryProject.CreateProjectPreferredRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectPreferredRoleHistory CreateProjectPreferredRoleHistory(Root root, DataObjectBase Parent)
        {
            ProjectPreferredRoleHistory obj = m_FactoryProject.CreateProjectPreferredRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectRegisterredRolePermission CreateProjectRegisterredRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectRegisterredRolePermission obj = m_Root.Cache.GetObject(ID) as ProjectRegisterredRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectRegisterredRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectRegisterredRolePermissionHistories CreateProjectRegisterredRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            ProjectRegisterredRolePermissionHistories coll = m_FactoryProject.CreateProjectRegisterredRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectRegisterredRolePermissionHistory CreateProjectRegisterredRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            ProjectRegisterredRolePermissionHistory obj = m_FactoryProject.CreateProjectRegisterredRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectRegisterredRolePermissions CreateProjectRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectRegisterredRolePermissions obj = m_FactoryProject.CreateProjectRegisterredRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectRole CreateProjectRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectRole obj = m_Root.Cache.GetObject(ID) as ProjectRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectRoleAuthorizationObject CreateProjectRoleAuthorizationObject(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectRoleAuthorizationObject obj = m_Root.Cache.GetObject(ID) as ProjectRoleAuthorizationObject;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectRoleAuthorizationObject(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectRoleAuthorizationObjectHistories CreateProjectRoleAuthorizationObjectHistories(Root root, DataObjectBase Parent)
        {
            ProjectRoleAuthorizationObjectHistories coll = m_FactoryProject.CreateProjectRoleAuthorizationObjectHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectRoleAuthorizationObjectHistory CreateProjectRoleAuthorizationObjectHistory(Root root, DataObjectBase Parent)
        {
            ProjectRoleAuthorizationObjectHistory obj = m_FactoryProject.CreateProjectRoleAuthorizationObjectHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectRoleAuthorizationObjects CreateProjectRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectRoleAuthorizationObjects obj = m_FactoryProject.CreateProjectRoleAuthorizationObjects(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectRoleHistories CreateProjectRoleHistories(Root root, DataObjectBase Parent)
        {
            ProjectRoleHistories coll = m_FactoryProject.CreateProjectRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectRoleHistory CreateProjectRoleHistory(Root root, DataObjectBase Parent)
        {
            ProjectRoleHistory obj = m_FactoryProject.CreateProjectRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectRolePermission CreateProjectRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectRolePermission obj = m_Root.Cache.GetObject(ID) as ProjectRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectRolePermissionHistories CreateProjectRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            ProjectRolePermissionHistories coll = m_FactoryProject.CreateProjectRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectRolePermissionHistory CreateProjectRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            ProjectRolePermissionHistory obj = m_FactoryProject.CreateProjectRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectRolePermissions CreateProjectRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectRolePermissions obj = m_FactoryProject.CreateProjectRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectRoleSetting CreateProjectRoleSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectRoleSetting obj = m_Root.Cache.GetObject(ID) as ProjectRoleSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectRoleSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectRoleSettingHistories CreateProjectRoleSettingHistories(Root root, DataObjectBase Parent)
        {
            ProjectRoleSettingHistories coll = m_FactoryProject.CreateProjectRoleSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectRoleSettingHistory CreateProjectRoleSettingHistory(Root root, DataObjectBase Parent)
        {
            ProjectRoleSettingHistory obj = m_FactoryProject.CreateProjectRoleSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectRoleSettings CreateProjectRoleSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectRoleSettings obj = m_FactoryProject.CreateProjectRoleSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectRoles CreateProjectRoles(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectRoles obj = m_FactoryProject.CreateProjectRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectSharedMedia CreateProjectSharedMedia(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectSharedMedia obj = m_Root.Cache.GetObject(ID) as ProjectSharedMedia;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectSharedMedia(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectSharedMedia CreateProjectSharedMedia(System.Guid ID, System.Guid IDType, DataCollectionBase Parent, bool ReadOnly)
        {
            return CreateProjectSharedMedia(ID, Parent, ReadOnly);
        }
        internal ProjectSharedMediaHistories CreateProjectSharedMediaHistories(Root root, DataObjectBase Parent)
        {
            ProjectSharedMediaHistories coll = m_FactoryProject.CreateProjectSharedMediaHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectSharedMediaHistory CreateProjectSharedMediaHistory(Root root, DataObjectBase Parent)
        {
            ProjectSharedMediaHistory obj = m_FactoryProject.CreateProjectSharedMediaHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectSharedMedias CreateProjectSharedMedias(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectSharedMedias obj = m_FactoryProject.CreateProjectSharedMedias(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectSharedString CreateProjectSharedString(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectSharedString obj = m_Root.Cache.GetObject(ID) as ProjectSharedString;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectSharedString(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectSharedString CreateProjectSharedString(System.Guid ID, System.Guid IDType, DataCollectionBase Parent, bool ReadOnly)
        {
            return CreateProjectSharedString(ID, Parent, ReadOnly);
        }
        internal ProjectSharedStringHistories CreateProjectSharedStringHistories(Root root, DataObjectBase Parent)
        {
            ProjectSharedStringHistories coll = m_FactoryProject.CreateProjectSharedStringHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectSharedStringHistory CreateProjectSharedStringHistory(Root root, DataObjectBase Parent)
        {
            ProjectSharedStringHistory obj = m_FactoryProject.CreateProjectSharedStringHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectSharedStringType CreateProjectSharedStringType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectSharedStringType obj = m_Root.Cache.GetObject(ID) as ProjectSharedStringType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectSharedStringType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectSharedStringTypes CreateProjectSharedStringTypes(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectSharedStringTypes obj = m_FactoryProject.CreateProjectSharedStringTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectSharedStringValue CreateProjectSharedStringValue(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectSharedStringValue obj = m_Root.Cache.GetObject(ID) as ProjectSharedStringValue;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectSharedStringValue(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectSharedStringValueHistories CreateProjectSharedStringValueHistories(Root root, DataObjectBase Parent)
        {
            ProjectSharedStringValueHistories coll = m_FactoryProject.CreateProjectSharedStringValueHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectSharedStringValueHistory CreateProjectSharedStringValueHistory(Root root, DataObjectBase Parent)
        {
            ProjectSharedStringValueHistory obj = m_FactoryProject.CreateProjectSharedStringValueHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectSharedStringValues CreateProjectSharedStringValues(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectSharedStringValues obj = m_FactoryProject.CreateProjectSharedStringValues(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectSharedStrings CreateProjectSharedStrings(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectSharedStrings obj = m_FactoryProject.CreateProjectSharedStrings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectStringHierarchy CreateProjectStringHierarchy(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectStringHierarchy obj = m_Root.Cache.GetObject(ID) as ProjectStringHierarchy;
            if (obj == null)
            {
                obj = (m_FactoryStringHierarchy != null ? m_FactoryStringHierarchy.CreateProjectStringHierarchy(Parent, ReadOnly) : m_FactoryProject.CreateProjectStringHierarchy(Parent, ReadOnly));
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectStringHierarchyHistories CreateProjectStringHierarchyHistories(Root root, DataObjectBase Parent)
        {
            ProjectStringHierarchyHistories coll = m_FactoryProject.CreateProjectStringHierarchyHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectStringHierarchyHistory CreateProjectStringHierarchyHistory(Root root, DataObjectBase Parent)
        {
            ProjectStringHierarchyHistory obj = m_FactoryProject.CreateProjectStringHierarchyHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectStringHierarchyMember CreateProjectStringHierarchyMember(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectStringHierarchyMember obj = m_Root.Cache.GetObject(ID) as ProjectStringHierarchyMember;
            if (obj == null)
            {
                obj = (m_FactoryStringHierarchy != null ? m_FactoryStringHierarchy.CreateProjectStringHierarchyMember(Parent, ReadOnly) : m_FactoryProject.CreateProjectStringHierarchyMember(Parent, ReadOnly));
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectStringHierarchyMemberHistories CreateProjectStringHierarchyMemberHistories(Root root, DataObjectBase Parent)
        {
            ProjectStringHierarchyMemberHistories coll = m_FactoryProject.CreateProjectStringHierarchyMemberHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectStringHierarchyMemberHistory CreateProjectStringHierarchyMemberHistory(Root root, DataObjectBase Parent)
        {
            ProjectStringHierarchyMemberHistory obj = m_FactoryProject.CreateProjectStringHierarchyMemberHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectStringHierarchyMembers CreateProjectStringHierarchyMembers(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectStringHierarchyMembers obj = (m_FactoryStringHierarchy != null ? m_FactoryStringHierarchy.CreateProjectStringHierarchyMembers(Parent, ReadOnly) : m_FactoryProject.CreateProjectStringHierarchyMembers(Parent, ReadOnly));
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectStringHierarchys CreateProjectStringHierarchys(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectStringHierarchys obj = (m_FactoryStringHierarchy != null ? m_FactoryStringHierarchy.CreateProjectStringHierarchys(Parent, ReadOnly) : m_FactoryProject.CreateProjectStringHierarchys(Parent, ReadOnly));
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectTask CreateProjectTask(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectTask obj = m_Root.Cache.GetObject(ID) as ProjectTask;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectTask(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectTaskHistories CreateProjectTaskHistories(Root root, DataObjectBase Parent)
        {
            ProjectTaskHistories coll = m_FactoryProject.CreateProjectTaskHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectTaskHistory CreateProjectTaskHistory(Root root, DataObjectBase Parent)
        {
            ProjectTaskHistory obj = m_FactoryProject.CreateProjectTaskHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectTaskUser CreateProjectTaskUser(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectTaskUser obj = m_Root.Cache.GetObject(ID) as ProjectTaskUser;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectTaskUser(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectTaskUserHistories CreateProjectTaskUserHistories(Root root, DataObjectBase Parent)
        {
            ProjectTaskUserHistories coll = m_FactoryProject.CreateProjectTaskUserHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectTaskUserHistory CreateProjectTaskUserHistory(Root root, DataObjectBase Parent)
        {
            ProjectTaskUserHistory obj = m_FactoryProject.CreateProjectTaskUserHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectTaskUsers CreateProjectTaskUsers(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectTaskUsers obj = m_FactoryProject.CreateProjectTaskUsers(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectTasks CreateProjectTasks(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectTasks obj = m_FactoryProject.CreateProjectTasks(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectUserPermission CreateProjectUserPermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectUserPermission obj = m_Root.Cache.GetObject(ID) as ProjectUserPermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectUserPermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectUserPermissionHistories CreateProjectUserPermissionHistories(Root root, DataObjectBase Parent)
        {
            ProjectUserPermissionHistories coll = m_FactoryProject.CreateProjectUserPermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectUserPermissionHistory CreateProjectUserPermissionHistory(Root root, DataObjectBase Parent)
        {
            ProjectUserPermissionHistory obj = m_FactoryProject.CreateProjectUserPermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectUserPermissions CreateProjectUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectUserPermissions obj = m_FactoryProject.CreateProjectUserPermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectUserSetting CreateProjectUserSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectUserSetting obj = m_Root.Cache.GetObject(ID) as ProjectUserSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectUserSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectUserSettingHistories CreateProjectUserSettingHistories(Root root, DataObjectBase Parent)
        {
            ProjectUserSettingHistories coll = m_FactoryProject.CreateProjectUserSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectUserSettingHistory CreateProjectUserSettingHistory(Root root, DataObjectBase Parent)
        {
            ProjectUserSettingHistory obj = m_FactoryProject.CreateProjectUserSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectUserSettings CreateProjectUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectUserSettings obj = m_FactoryProject.CreateProjectUserSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectVariable CreateProjectVariable(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectVariable obj = m_Root.Cache.GetObject(ID) as ProjectVariable;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectVariable(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectVariableHistories CreateProjectVariableHistories(Root root, DataObjectBase Parent)
        {
            ProjectVariableHistories coll = m_FactoryProject.CreateProjectVariableHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectVariableHistory CreateProjectVariableHistory(Root root, DataObjectBase Parent)
        {
            ProjectVariableHistory obj = m_FactoryProject.CreateProjectVariableHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectVariableRoleValue CreateProjectVariableRoleValue(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectVariableRoleValue obj = m_Root.Cache.GetObject(ID) as ProjectVariableRoleValue;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectVariableRoleValue(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectVariableRoleValueHistories CreateProjectVariableRoleValueHistories(Root root, DataObjectBase Parent)
        {
            ProjectVariableRoleValueHistories coll = m_FactoryProject.CreateProjectVariableRoleValueHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectVariableRoleValueHistory CreateProjectVariableRoleValueHistory(Root root, DataObjectBase Parent)
        {
            ProjectVariableRoleValueHistory obj = m_FactoryProject.CreateProjectVariableRoleValueHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectVariableRoleValues CreateProjectVariableRoleValues(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectVariableRoleValues obj = m_FactoryProject.CreateProjectVariableRoleValues(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectVariableValue CreateProjectVariableValue(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ProjectVariableValue obj = m_Root.Cache.GetObject(ID) as ProjectVariableValue;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateProjectVariableValue(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ProjectVariableValueHistories CreateProjectVariableValueHistories(Root root, DataObjectBase Parent)
        {
            ProjectVariableValueHistories coll = m_FactoryProject.CreateProjectVariableValueHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ProjectVariableValueHistory CreateProjectVariableValueHistory(Root root, DataObjectBase Parent)
        {
            ProjectVariableValueHistory obj = m_FactoryProject.CreateProjectVariableValueHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ProjectVariableValues CreateProjectVariableValues(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectVariableValues obj = m_FactoryProject.CreateProjectVariableValues(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ProjectVariables CreateProjectVariables(DataObjectBase Parent, bool ReadOnly)
        {
            ProjectVariables obj = m_FactoryProject.CreateProjectVariables(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal Projects CreateProjects(DataObjectBase Parent, bool ReadOnly)
        {
            Projects obj = m_FactoryProject.CreateProjects(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal RegisterredApplication CreateRegisterredApplication(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            RegisterredApplication obj = m_Root.Cache.GetObject(ID) as RegisterredApplication;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateRegisterredApplication(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal RegisterredApplicationHistories CreateRegisterredApplicationHistories(Root root, DataObjectBase Parent)
        {
            RegisterredApplicationHistories coll = m_FactoryProject.CreateRegisterredApplicationHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal RegisterredApplicationHistory CreateRegisterredApplicationHistory(Root root, DataObjectBase Parent)
        {
            RegisterredApplicationHistory obj = m_FactoryProject.CreateRegisterredApplicationHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal RegisterredApplications CreateRegisterredApplications(DataObjectBase Parent, bool ReadOnly)
        {
            RegisterredApplications obj = m_FactoryProject.CreateRegisterredApplications(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal RegisterredRolePermission CreateRegisterredRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            RegisterredRolePermission obj = m_Root.Cache.GetObject(ID) as RegisterredRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateRegisterredRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal RegisterredRolePermissionHistories CreateRegisterredRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            RegisterredRolePermissionHistories coll = m_FactoryProject.CreateRegisterredRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal RegisterredRolePermissionHistory CreateRegisterredRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            RegisterredRolePermissionHistory obj = m_FactoryProject.CreateRegisterredRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal RegisterredRolePermissions CreateRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            RegisterredRolePermissions obj = m_FactoryProject.CreateRegisterredRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal Reporting CreateReporting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            Reporting obj = m_Root.Cache.GetObject(ID) as Reporting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReporting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal Reporting CreateReporting(System.Guid ID, System.Guid IDType, DataCollectionBase Parent, bool ReadOnly)
        {
            return CreateReporting(ID, Parent, ReadOnly);
        }
        internal ReportingAlias CreateReportingAlias(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingAlias obj = m_Root.Cache.GetObject(ID) as ReportingAlias;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingAlias(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingAliasHistories CreateReportingAliasHistories(Root root, DataObjectBase Parent)
        {
            ReportingAliasHistories coll = m_FactoryProject.CreateReportingAliasHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingAliasHistory CreateReportingAliasHistory(Root root, DataObjectBase Parent)
        {
            ReportingAliasHistory obj = m_FactoryProject.CreateReportingAliasHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingAliass CreateReportingAliass(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingAliass obj = m_FactoryProject.CreateReportingAliass(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingBook CreateReportingBook(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingBook obj = m_Root.Cache.GetObject(ID) as ReportingBook;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingBook(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingBook CreateReportingBook(System.Guid ID, System.Guid IDType, DataCollectionBase Parent, bool ReadOnly)
        {
            return CreateReportingBook(ID, Parent, ReadOnly);
        }
        internal ReportingBookFolder CreateReportingBookFolder(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingBookFolder obj = m_Root.Cache.GetObject(ID) as ReportingBookFolder;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingBookFolder(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingBookFolderHistories CreateReportingBookFolderHistories(Root root, DataObjectBase Parent)
        {
            ReportingBookFolderHistories coll = m_FactoryProject.CreateReportingBookFolderHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingBookFolderHistory CreateReportingBookFolderHistory(Root root, DataObjectBase Parent)
        {
            ReportingBookFolderHistory obj = m_FactoryProject.CreateReportingBookFolderHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingBookFolderRolePermission CreateReportingBookFolderRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingBookFolderRolePermission obj = m_Root.Cache.GetObject(ID) as ReportingBookFolderRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingBookFolderRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingBookFolderRolePermissionHistories CreateReportingBookFolderRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            ReportingBookFolderRolePermissionHistories coll = m_FactoryProject.CreateReportingBookFolderRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingBookFolderRolePermissionHistory CreateReportingBookFolderRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            ReportingBookFolderRolePermissionHistory obj = m_FactoryProject.CreateReportingBookFolderRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingBookFolderRolePermissions CreateReportingBookFolderRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingBookFolderRolePermissions obj = m_FactoryProject.CreateReportingBookFolderRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingBookFolderRoleSetting CreateReportingBookFolderRoleSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingBookFolderRoleSetting obj = m_Root.Cache.GetObject(ID) as ReportingBookFolderRoleSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingBookFolderRoleSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingBookFolderRoleSettingHistories CreateReportingBookFolderRoleSettingHistories(Root root, DataObjectBase Parent)
        {
            ReportingBookFolderRoleSettingHistories coll = m_FactoryProject.CreateReportingBookFolderRoleSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingBookFolderRoleSettingHistory CreateReportingBookFolderRoleSettingHistory(Root root, DataObjectBase Parent)
        {
            ReportingBookFolderRoleSettingHistory obj = m_FactoryProject.CreateReportingBookFolderRoleSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingBookFolderType CreateReportingBookFolderType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingBookFolderType obj = m_Root.Cache.GetObject(ID) as ReportingBookFolderType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingBookFolderType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingBookFolderTypes CreateReportingBookFolderTypes(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingBookFolderTypes obj = m_FactoryProject.CreateReportingBookFolderTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingBookFolderUserPermission CreateReportingBookFolderUserPermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingBookFolderUserPermission obj = m_Root.Cache.GetObject(ID) as ReportingBookFolderUserPermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingBookFolderUserPermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingBookFolderUserPermissionHistories CreateReportingBookFolderUserPermissionHistories(Root root, DataObjectBase Parent)
        {
            ReportingBookFolderUserPermissionHistories coll = m_FactoryProject.CreateReportingBookFolderUserPermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingBookFolderUserPermissionHistory CreateReportingBookFolderUserPermissionHistory(Root root, DataObjectBase Parent)
        {
            ReportingBookFolderUserPermissionHistory obj = m_FactoryProject.CreateReportingBookFolderUserPermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingBookFolderUserPermissions CreateReportingBookFolderUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingBookFolderUserPermissions obj = m_FactoryProject.CreateReportingBookFolderUserPermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingBookFolderUserSetting CreateReportingBookFolderUserSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingBookFolderUserSetting obj = m_Root.Cache.GetObject(ID) as ReportingBookFolderUserSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingBookFolderUserSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingBookFolderUserSettingHistories CreateReportingBookFolderUserSettingHistories(Root root, DataObjectBase Parent)
        {
            ReportingBookFolderUserSettingHistories coll = m_FactoryProject.CreateReportingBookFolderUserSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingBookFolderUserSettingHistory CreateReportingBookFolderUserSettingHistory(Root root, DataObjectBase Parent)
        {
            ReportingBookFolderUserSettingHistory obj = m_FactoryProject.CreateReportingBookFolderUserSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingBookFolderUserSettings CreateReportingBookFolderUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingBookFolderUserSettings obj = m_FactoryProject.CreateReportingBookFolderUserSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingBookFolders CreateReportingBookFolders(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingBookFolders obj = m_FactoryProject.CreateReportingBookFolders(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingBookHistories CreateReportingBookHistories(Root root, DataObjectBase Parent)
        {
            ReportingBookHistories coll = m_FactoryProject.CreateReportingBookHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingBookHistory CreateReportingBookHistory(Root root, DataObjectBase Parent)
        {
            ReportingBookHistory obj = m_FactoryProject.CreateReportingBookHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingBookReport CreateReportingBookReport(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingBookReport obj = m_Root.Cache.GetObject(ID) as ReportingBookReport;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingBookReport(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingBookReport CreateReportingBookReport(System.Guid ID, System.Guid IDType, DataCollectionBase Parent, bool ReadOnly)
        {
            return CreateReportingBookReport(ID, Parent, ReadOnly);
        }
        internal ReportingBookReportAction CreateReportingBookReportAction(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingBookReportAction obj = m_Root.Cache.GetObject(ID) as ReportingBookReportAction;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingBookReportAction(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingBookReportActionHistories CreateReportingBookReportActionHistories(Root root, DataObjectBase Parent)
        {
            ReportingBookReportActionHistories coll = m_FactoryProject.CreateReportingBookReportActionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingBookReportActionHistory CreateReportingBookReportActionHistory(Root root, DataObjectBase Parent)
        {
            ReportingBookReportActionHistory obj = m_FactoryProject.CreateReportingBookReportActionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingBookReportActions CreateReportingBookReportActions(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingBookReportActions obj = m_FactoryProject.CreateReportingBookReportActions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingBookReportHistories CreateReportingBookReportHistories(Root root, DataObjectBase Parent)
        {
            ReportingBookReportHistories coll = m_FactoryProject.CreateReportingBookReportHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingBookReportHistory CreateReportingBookReportHistory(Root root, DataObjectBase Parent)
        {
            ReportingBookReportHistory obj = m_FactoryProject.CreateReportingBookReportHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingBookReportType CreateReportingBookReportType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingBookReportType obj = m_Root.Cache.GetObject(ID) as ReportingBookReportType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingBookReportType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingBookReportTypes CreateReportingBookReportTypes(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingBookReportTypes obj = m_FactoryProject.CreateReportingBookReportTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingBookReports CreateReportingBookReports(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingBookReports obj = m_FactoryProject.CreateReportingBookReports(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingBookRolePermission CreateReportingBookRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingBookRolePermission obj = m_Root.Cache.GetObject(ID) as ReportingBookRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingBookRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingBookRolePermissionHistories CreateReportingBookRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            ReportingBookRolePermissionHistories coll = m_FactoryProject.CreateReportingBookRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingBookRolePermissionHistory CreateReportingBookRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            ReportingBookRolePermissionHistory obj = m_FactoryProject.CreateReportingBookRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingBookRolePermissions CreateReportingBookRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingBookRolePermissions obj = m_FactoryProject.CreateReportingBookRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingBookRoleSetting CreateReportingBookRoleSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingBookRoleSetting obj = m_Root.Cache.GetObject(ID) as ReportingBookRoleSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingBookRoleSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingBookRoleSettingHistories CreateReportingBookRoleSettingHistories(Root root, DataObjectBase Parent)
        {
            ReportingBookRoleSettingHistories coll = m_FactoryProject.CreateReportingBookRoleSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingBookRoleSettingHistory CreateReportingBookRoleSettingHistory(Root root, DataObjectBase Parent)
        {
            ReportingBookRoleSettingHistory obj = m_FactoryProject.CreateReportingBookRoleSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingBookType CreateReportingBookType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingBookType obj = m_Root.Cache.GetObject(ID) as ReportingBookType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingBookType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingBookTypes CreateReportingBookTypes(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingBookTypes obj = m_FactoryProject.CreateReportingBookTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingBookUserPermission CreateReportingBookUserPermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingBookUserPermission obj = m_Root.Cache.GetObject(ID) as ReportingBookUserPermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingBookUserPermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingBookUserPermissionHistories CreateReportingBookUserPermissionHistories(Root root, DataObjectBase Parent)
        {
            ReportingBookUserPermissionHistories coll = m_FactoryProject.CreateReportingBookUserPermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingBookUserPermissionHistory CreateReportingBookUserPermissionHistory(Root root, DataObjectBase Parent)
        {
            ReportingBookUserPermissionHistory obj = m_FactoryProject.CreateReportingBookUserPermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingBookUserPermissions CreateReportingBookUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingBookUserPermissions obj = m_FactoryProject.CreateReportingBookUserPermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingBookUserSetting CreateReportingBookUserSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingBookUserSetting obj = m_Root.Cache.GetObject(ID) as ReportingBookUserSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingBookUserSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingBookUserSettingHistories CreateReportingBookUserSettingHistories(Root root, DataObjectBase Parent)
        {
            ReportingBookUserSettingHistories coll = m_FactoryProject.CreateReportingBookUserSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingBookUserSettingHistory CreateReportingBookUserSettingHistory(Root root, DataObjectBase Parent)
        {
            ReportingBookUserSettingHistory obj = m_FactoryProject.CreateReportingBookUserSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingBookUserSettings CreateReportingBookUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingBookUserSettings obj = m_FactoryProject.CreateReportingBookUserSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingBooks CreateReportingBooks(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingBooks obj = m_FactoryProject.CreateReportingBooks(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingFolder CreateReportingFolder(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingFolder obj = m_Root.Cache.GetObject(ID) as ReportingFolder;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingFolder(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingFolder CreateReportingFolder(System.Guid ID, System.Guid IDType, DataCollectionBase Parent, bool ReadOnly)
        {
            return CreateReportingFolder(ID, Parent, ReadOnly);
        }
        internal ReportingFolderPrint CreateReportingFolderPrint(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingFolderPrint obj = m_Root.Cache.GetObject(ID) as ReportingFolderPrint;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingFolderPrint(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingFolderPrintHistories CreateReportingFolderPrintHistories(Root root, DataObjectBase Parent)
        {
            ReportingFolderPrintHistories coll = m_FactoryProject.CreateReportingFolderPrintHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingFolderPrintHistory CreateReportingFolderPrintHistory(Root root, DataObjectBase Parent)
        {
            ReportingFolderPrintHistory obj = m_FactoryProject.CreateReportingFolderPrintHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingFolderPrints CreateReportingFolderPrints(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingFolderPrints obj = m_FactoryProject.CreateReportingFolderPrints(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingFolderRolePermission CreateReportingFolderRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingFolderRolePermission obj = m_Root.Cache.GetObject(ID) as ReportingFolderRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingFolderRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingFolderRolePermissionHistories CreateReportingFolderRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            ReportingFolderRolePermissionHistories coll = m_FactoryProject.CreateReportingFolderRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingFolderRolePermissionHistory CreateReportingFolderRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            ReportingFolderRolePermissionHistory obj = m_FactoryProject.CreateReportingFolderRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingFolderRolePermissions CreateReportingFolderRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingFolderRolePermissions obj = m_FactoryProject.CreateReportingFolderRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingFolderRoleSetting CreateReportingFolderRoleSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingFolderRoleSetting obj = m_Root.Cache.GetObject(ID) as ReportingFolderRoleSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingFolderRoleSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingFolderRoleSettingHistories CreateReportingFolderRoleSettingHistories(Root root, DataObjectBase Parent)
        {
            ReportingFolderRoleSettingHistories coll = m_FactoryProject.CreateReportingFolderRoleSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingFolderRoleSettingHistory CreateReportingFolderRoleSettingHistory(Root root, DataObjectBase Parent)
        {
            ReportingFolderRoleSettingHistory obj = m_FactoryProject.CreateReportingFolderRoleSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingFolderRoleSettings CreateReportingFolderRoleSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingFolderRoleSettings obj = m_FactoryProject.CreateReportingFolderRoleSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingFolderType CreateReportingFolderType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingFolderType obj = m_Root.Cache.GetObject(ID) as ReportingFolderType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingFolderType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingFolderTypes CreateReportingFolderTypes(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingFolderTypes obj = m_FactoryProject.CreateReportingFolderTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingFolderUserPermission CreateReportingFolderUserPermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingFolderUserPermission obj = m_Root.Cache.GetObject(ID) as ReportingFolderUserPermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingFolderUserPermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingFolderUserPermissionHistories CreateReportingFolderUserPermissionHistories(Root root, DataObjectBase Parent)
        {
            ReportingFolderUserPermissionHistories coll = m_FactoryProject.CreateReportingFolderUserPermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingFolderUserPermissionHistory CreateReportingFolderUserPermissionHistory(Root root, DataObjectBase Parent)
        {
            ReportingFolderUserPermissionHistory obj = m_FactoryProject.CreateReportingFolderUserPermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingFolderUserPermissions CreateReportingFolderUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingFolderUserPermissions obj = m_FactoryProject.CreateReportingFolderUserPermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingFolderUserSetting CreateReportingFolderUserSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingFolderUserSetting obj = m_Root.Cache.GetObject(ID) as ReportingFolderUserSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingFolderUserSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingFolderUserSettingHistories CreateReportingFolderUserSettingHistories(Root root, DataObjectBase Parent)
        {
            ReportingFolderUserSettingHistories coll = m_FactoryProject.CreateReportingFolderUserSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingFolderUserSettingHistory CreateReportingFolderUserSettingHistory(Root root, DataObjectBase Parent)
        {
            ReportingFolderUserSettingHistory obj = m_FactoryProject.CreateReportingFolderUserSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingFolderUserSettings CreateReportingFolderUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingFolderUserSettings obj = m_FactoryProject.CreateReportingFolderUserSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingFolders CreateReportingFolders(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingFolders obj = m_FactoryProject.CreateReportingFolders(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingHistories CreateReportingHistories(Root root, DataObjectBase Parent)
        {
            ReportingHistories coll = m_FactoryProject.CreateReportingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingHistory CreateReportingHistory(Root root, DataObjectBase Parent)
        {
            ReportingHistory obj = m_FactoryProject.CreateReportingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingJoinedUser CreateReportingJoinedUser(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingJoinedUser obj = m_Root.Cache.GetObject(ID) as ReportingJoinedUser;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingJoinedUser(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingJoinedUserHistories CreateReportingJoinedUserHistories(Root root, DataObjectBase Parent)
        {
            ReportingJoinedUserHistories coll = m_FactoryProject.CreateReportingJoinedUserHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingJoinedUserHistory CreateReportingJoinedUserHistory(Root root, DataObjectBase Parent)
        {
            ReportingJoinedUserHistory obj = m_FactoryProject.CreateReportingJoinedUserHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingJoinedUsers CreateReportingJoinedUsers(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingJoinedUsers obj = m_FactoryProject.CreateReportingJoinedUsers(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingPOV CreateReportingPOV(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingPOV obj = m_Root.Cache.GetObject(ID) as ReportingPOV;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingPOV(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingPOVAreaBackground CreateReportingPOVAreaBackground(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingPOVAreaBackground obj = m_Root.Cache.GetObject(ID) as ReportingPOVAreaBackground;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingPOVAreaBackground(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingPOVAreaBackgrounds CreateReportingPOVAreaBackgrounds(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingPOVAreaBackgrounds obj = m_FactoryProject.CreateReportingPOVAreaBackgrounds(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingPOVHistories CreateReportingPOVHistories(Root root, DataObjectBase Parent)
        {
            ReportingPOVHistories coll = m_FactoryProject.CreateReportingPOVHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingPOVHistory CreateReportingPOVHistory(Root root, DataObjectBase Parent)
        {
            ReportingPOVHistory obj = m_FactoryProject.CreateReportingPOVHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingPOVLayout CreateReportingPOVLayout(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingPOVLayout obj = m_Root.Cache.GetObject(ID) as ReportingPOVLayout;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingPOVLayout(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingPOVLayoutHistories CreateReportingPOVLayoutHistories(Root root, DataObjectBase Parent)
        {
            ReportingPOVLayoutHistories coll = m_FactoryProject.CreateReportingPOVLayoutHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingPOVLayoutHistory CreateReportingPOVLayoutHistory(Root root, DataObjectBase Parent)
        {
            ReportingPOVLayoutHistory obj = m_FactoryProject.CreateReportingPOVLayoutHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingPOVLayoutMedia CreateReportingPOVLayoutMedia(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingPOVLayoutMedia obj = m_Root.Cache.GetObject(ID) as ReportingPOVLayoutMedia;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingPOVLayoutMedia(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingPOVLayoutMedias CreateReportingPOVLayoutMedias(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingPOVLayoutMedias obj = m_FactoryProject.CreateReportingPOVLayoutMedias(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingPOVLayouts CreateReportingPOVLayouts(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingPOVLayouts obj = m_FactoryProject.CreateReportingPOVLayouts(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingPOVSetting CreateReportingPOVSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingPOVSetting obj = m_Root.Cache.GetObject(ID) as ReportingPOVSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingPOVSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingPOVSettingHistories CreateReportingPOVSettingHistories(Root root, DataObjectBase Parent)
        {
            ReportingPOVSettingHistories coll = m_FactoryProject.CreateReportingPOVSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingPOVSettingHistory CreateReportingPOVSettingHistory(Root root, DataObjectBase Parent)
        {
            ReportingPOVSettingHistory obj = m_FactoryProject.CreateReportingPOVSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingPOVSettings CreateReportingPOVSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingPOVSettings obj = m_FactoryProject.CreateReportingPOVSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingPOVs CreateReportingPOVs(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingPOVs obj = m_FactoryProject.CreateReportingPOVs(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingPreferredRole CreateReportingPreferredRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingPreferredRole obj = m_Root.Cache.GetObject(ID) as ReportingPreferredRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingPreferredRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingPreferredRoleHistories CreateReportingPreferredRoleHistories(Root root, DataObjectBase Parent)
        {
            ReportingPreferredRoleHistories coll = m_FactoryProject.CreateReportingPreferredRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingPreferredRoleHistory CreateReportingPreferredRoleHistory(Root root, DataObjectBase Parent)
        {
            ReportingPreferredRoleHistory obj = m_FactoryProject.CreateReportingPreferredRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingPreferredRoles CreateReportingPreferredRoles(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingPreferredRoles obj = m_FactoryProject.CreateReportingPreferredRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingRegisterredRolePermission CreateReportingRegisterredRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingRegisterredRolePermission obj = m_Root.Cache.GetObject(ID) as ReportingRegisterredRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingRegisterredRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingRegisterredRolePermissionHistories CreateReportingRegisterredRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            ReportingRegisterredRolePermissionHistories coll = m_FactoryProject.CreateReportingRegisterredRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingRegisterredRolePermissionHistory CreateReportingRegisterredRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            ReportingRegisterredRolePermissionHistory obj = m_FactoryProject.CreateReportingRegisterredRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingRegisterredRolePermissions CreateReportingRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingRegisterredRolePermissions obj = m_FactoryProject.CreateReportingRegisterredRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingReport CreateReportingReport(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingReport obj = m_Root.Cache.GetObject(ID) as ReportingReport;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingReport(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingReport CreateReportingReport(System.Guid ID, System.Guid IDType, DataCollectionBase Parent, bool ReadOnly)
        {
            return CreateReportingReport(ID, Parent, ReadOnly);
        }
        internal ReportingReportHistories CreateReportingReportHistories(Root root, DataObjectBase Parent)
        {
            ReportingReportHistories coll = m_FactoryProject.CreateReportingReportHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingReportHistory CreateReportingReportHistory(Root root, DataObjectBase Parent)
        {
            ReportingReportHistory obj = m_FactoryProject.CreateReportingReportHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingReportPrint CreateReportingReportPrint(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingReportPrint obj = m_Root.Cache.GetObject(ID) as ReportingReportPrint;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingReportPrint(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingReportPrintHistories CreateReportingReportPrintHistories(Root root, DataObjectBase Parent)
        {
            ReportingReportPrintHistories coll = m_FactoryProject.CreateReportingReportPrintHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingReportPrintHistory CreateReportingReportPrintHistory(Root root, DataObjectBase Parent)
        {
            ReportingReportPrintHistory obj = m_FactoryProject.CreateReportingReportPrintHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingReportPrints CreateReportingReportPrints(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingReportPrints obj = m_FactoryProject.CreateReportingReportPrints(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingReportRolePermission CreateReportingReportRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingReportRolePermission obj = m_Root.Cache.GetObject(ID) as ReportingReportRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingReportRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingReportRolePermissionHistories CreateReportingReportRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            ReportingReportRolePermissionHistories coll = m_FactoryProject.CreateReportingReportRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingReportRolePermissionHistory CreateReportingReportRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            ReportingReportRolePermissionHistory obj = m_FactoryProject.CreateReportingReportRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingReportRolePermissions CreateReportingReportRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingReportRolePermissions obj = m_FactoryProject.CreateReportingReportRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingReportRoleSetting CreateReportingReportRoleSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingReportRoleSetting obj = m_Root.Cache.GetObject(ID) as ReportingReportRoleSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingReportRoleSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingReportRoleSettingHistories CreateReportingReportRoleSettingHistories(Root root, DataObjectBase Parent)
        {
            ReportingReportRoleSettingHistories coll = m_FactoryProject.CreateReportingReportRoleSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingReportRoleSettingHistory CreateReportingReportRoleSettingHistory(Root root, DataObjectBase Parent)
        {
            ReportingReportRoleSettingHistory obj = m_FactoryProject.CreateReportingReportRoleSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingReportRoleSettings CreateReportingReportRoleSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingReportRoleSettings obj = m_FactoryProject.CreateReportingReportRoleSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingReportScript CreateReportingReportScript(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingReportScript obj = m_Root.Cache.GetObject(ID) as ReportingReportScript;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingReportScript(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingReportScriptHistories CreateReportingReportScriptHistories(Root root, DataObjectBase Parent)
        {
            ReportingReportScriptHistories coll = m_FactoryProject.CreateReportingReportScriptHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingReportScriptHistory CreateReportingReportScriptHistory(Root root, DataObjectBase Parent)
        {
            ReportingReportScriptHistory obj = m_FactoryProject.CreateReportingReportScriptHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingReportScripts CreateReportingReportScripts(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingReportScripts obj = m_FactoryProject.CreateReportingReportScripts(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingReportType CreateReportingReportType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingReportType obj = m_Root.Cache.GetObject(ID) as ReportingReportType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingReportType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingReportTypes CreateReportingReportTypes(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingReportTypes obj = m_FactoryProject.CreateReportingReportTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingReportUserPermission CreateReportingReportUserPermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingReportUserPermission obj = m_Root.Cache.GetObject(ID) as ReportingReportUserPermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingReportUserPermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingReportUserPermissionHistories CreateReportingReportUserPermissionHistories(Root root, DataObjectBase Parent)
        {
            ReportingReportUserPermissionHistories coll = m_FactoryProject.CreateReportingReportUserPermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingReportUserPermissionHistory CreateReportingReportUserPermissionHistory(Root root, DataObjectBase Parent)
        {
            ReportingReportUserPermissionHistory obj = m_FactoryProject.CreateReportingReportUserPermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingReportUserPermissions CreateReportingReportUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingReportUserPermissions obj = m_FactoryProject.CreateReportingReportUserPermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingReportUserSetting CreateReportingReportUserSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingReportUserSetting obj = m_Root.Cache.GetObject(ID) as ReportingReportUserSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingReportUserSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingReportUserSettingHistories CreateReportingReportUserSettingHistories(Root root, DataObjectBase Parent)
        {
            ReportingReportUserSettingHistories coll = m_FactoryProject.CreateReportingReportUserSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingReportUserSettingHistory CreateReportingReportUserSettingHistory(Root root, DataObjectBase Parent)
        {
            ReportingReportUserSettingHistory obj = m_FactoryProject.CreateReportingReportUserSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingReportUserSettings CreateReportingReportUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingReportUserSettings obj = m_FactoryProject.CreateReportingReportUserSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingReportVariable CreateReportingReportVariable(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingReportVariable obj = m_Root.Cache.GetObject(ID) as ReportingReportVariable;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingReportVariable(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingReportVariableHistories CreateReportingReportVariableHistories(Root root, DataObjectBase Parent)
        {
            ReportingReportVariableHistories coll = m_FactoryProject.CreateReportingReportVariableHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingReportVariableHistory CreateReportingReportVariableHistory(Root root, DataObjectBase Parent)
        {
            ReportingReportVariableHistory obj = m_FactoryProject.CreateReportingReportVariableHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingReportVariableVar CreateReportingReportVariableVar(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingReportVariableVar obj = m_Root.Cache.GetObject(ID) as ReportingReportVariableVar;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingReportVariableVar(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingReportVariableVarHistories CreateReportingReportVariableVarHistories(Root root, DataObjectBase Parent)
        {
            ReportingReportVariableVarHistories coll = m_FactoryProject.CreateReportingReportVariableVarHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingReportVariableVarHistory CreateReportingReportVariableVarHistory(Root root, DataObjectBase Parent)
        {
            ReportingReportVariableVarHistory obj = m_FactoryProject.CreateReportingReportVariableVarHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingReportVariableVars CreateReportingReportVariableVars(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingReportVariableVars obj = m_FactoryProject.CreateReportingReportVariableVars(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingReportVariables CreateReportingReportVariables(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingReportVariables obj = m_FactoryProject.CreateReportingReportVariables(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingReports CreateReportingReports(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingReports obj = m_FactoryProject.CreateReportingReports(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingRole CreateReportingRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingRole obj = m_Root.Cache.GetObject(ID) as ReportingRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingRoleAuthorizationObject CreateReportingRoleAuthorizationObject(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingRoleAuthorizationObject obj = m_Root.Cache.GetObject(ID) as ReportingRoleAuthorizationObject;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingRoleAuthorizationObject(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingRoleAuthorizationObjects CreateReportingRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingRoleAuthorizationObjects obj = m_FactoryProject.CreateReportingRoleAuthorizationObjects(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingRoleHistories CreateReportingRoleHistories(Root root, DataObjectBase Parent)
        {
            ReportingRoleHistories coll = m_FactoryProject.CreateReportingRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingRoleHistory CreateReportingRoleHistory(Root root, DataObjectBase Parent)
        {
            ReportingRoleHistory obj = m_FactoryProject.CreateReportingRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingRolePermission CreateReportingRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingRolePermission obj = m_Root.Cache.GetObject(ID) as ReportingRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingRolePermissionHistories CreateReportingRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            ReportingRolePermissionHistories coll = m_FactoryProject.CreateReportingRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingRolePermissionHistory CreateReportingRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            ReportingRolePermissionHistory obj = m_FactoryProject.CreateReportingRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingRolePermissions CreateReportingRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingRolePermissions obj = m_FactoryProject.CreateReportingRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingRoleSetting CreateReportingRoleSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingRoleSetting obj = m_Root.Cache.GetObject(ID) as ReportingRoleSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingRoleSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingRoleSettingHistories CreateReportingRoleSettingHistories(Root root, DataObjectBase Parent)
        {
            ReportingRoleSettingHistories coll = m_FactoryProject.CreateReportingRoleSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingRoleSettingHistory CreateReportingRoleSettingHistory(Root root, DataObjectBase Parent)
        {
            ReportingRoleSettingHistory obj = m_FactoryProject.CreateReportingRoleSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingRoleSettings CreateReportingRoleSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingRoleSettings obj = m_FactoryProject.CreateReportingRoleSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingRoles CreateReportingRoles(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingRoles obj = m_FactoryProject.CreateReportingRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingSchedule CreateReportingSchedule(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingSchedule obj = m_Root.Cache.GetObject(ID) as ReportingSchedule;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingSchedule(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingScheduleActivity CreateReportingScheduleActivity(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingScheduleActivity obj = m_Root.Cache.GetObject(ID) as ReportingScheduleActivity;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingScheduleActivity(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingScheduleActivityHistories CreateReportingScheduleActivityHistories(Root root, DataObjectBase Parent)
        {
            ReportingScheduleActivityHistories coll = m_FactoryProject.CreateReportingScheduleActivityHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingScheduleActivityHistory CreateReportingScheduleActivityHistory(Root root, DataObjectBase Parent)
        {
            ReportingScheduleActivityHistory obj = m_FactoryProject.CreateReportingScheduleActivityHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingScheduleActivitys CreateReportingScheduleActivitys(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingScheduleActivitys obj = m_FactoryProject.CreateReportingScheduleActivitys(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingScheduleDeliveryType CreateReportingScheduleDeliveryType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingScheduleDeliveryType obj = m_Root.Cache.GetObject(ID) as ReportingScheduleDeliveryType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingScheduleDeliveryType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingScheduleDeliveryTypes CreateReportingScheduleDeliveryTypes(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingScheduleDeliveryTypes obj = m_FactoryProject.CreateReportingScheduleDeliveryTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingScheduleFormatType CreateReportingScheduleFormatType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingScheduleFormatType obj = m_Root.Cache.GetObject(ID) as ReportingScheduleFormatType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingScheduleFormatType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingScheduleFormatTypes CreateReportingScheduleFormatTypes(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingScheduleFormatTypes obj = m_FactoryProject.CreateReportingScheduleFormatTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingScheduleHistories CreateReportingScheduleHistories(Root root, DataObjectBase Parent)
        {
            ReportingScheduleHistories coll = m_FactoryProject.CreateReportingScheduleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingScheduleHistory CreateReportingScheduleHistory(Root root, DataObjectBase Parent)
        {
            ReportingScheduleHistory obj = m_FactoryProject.CreateReportingScheduleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingScheduleResultType CreateReportingScheduleResultType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingScheduleResultType obj = m_Root.Cache.GetObject(ID) as ReportingScheduleResultType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingScheduleResultType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingScheduleResultTypes CreateReportingScheduleResultTypes(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingScheduleResultTypes obj = m_FactoryProject.CreateReportingScheduleResultTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingSchedules CreateReportingSchedules(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingSchedules obj = m_FactoryProject.CreateReportingSchedules(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingScript CreateReportingScript(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingScript obj = m_Root.Cache.GetObject(ID) as ReportingScript;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingScript(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingScriptEvent CreateReportingScriptEvent(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingScriptEvent obj = m_Root.Cache.GetObject(ID) as ReportingScriptEvent;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingScriptEvent(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingScriptEvents CreateReportingScriptEvents(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingScriptEvents obj = m_FactoryProject.CreateReportingScriptEvents(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingScriptLanguage CreateReportingScriptLanguage(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingScriptLanguage obj = m_Root.Cache.GetObject(ID) as ReportingScriptLanguage;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingScriptLanguage(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingScriptLanguages CreateReportingScriptLanguages(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingScriptLanguages obj = m_FactoryProject.CreateReportingScriptLanguages(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingScripts CreateReportingScripts(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingScripts obj = m_FactoryProject.CreateReportingScripts(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingTaskListview CreateReportingTaskListview(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingTaskListview obj = m_Root.Cache.GetObject(ID) as ReportingTaskListview;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingTaskListview(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingTaskListviewHistories CreateReportingTaskListviewHistories(Root root, DataObjectBase Parent)
        {
            ReportingTaskListviewHistories coll = m_FactoryProject.CreateReportingTaskListviewHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingTaskListviewHistory CreateReportingTaskListviewHistory(Root root, DataObjectBase Parent)
        {
            ReportingTaskListviewHistory obj = m_FactoryProject.CreateReportingTaskListviewHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingTaskListviews CreateReportingTaskListviews(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingTaskListviews obj = m_FactoryProject.CreateReportingTaskListviews(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingTaskPOV CreateReportingTaskPOV(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingTaskPOV obj = m_Root.Cache.GetObject(ID) as ReportingTaskPOV;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingTaskPOV(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingTaskPOVHistories CreateReportingTaskPOVHistories(Root root, DataObjectBase Parent)
        {
            ReportingTaskPOVHistories coll = m_FactoryProject.CreateReportingTaskPOVHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingTaskPOVHistory CreateReportingTaskPOVHistory(Root root, DataObjectBase Parent)
        {
            ReportingTaskPOVHistory obj = m_FactoryProject.CreateReportingTaskPOVHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingTaskPOVs CreateReportingTaskPOVs(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingTaskPOVs obj = m_FactoryProject.CreateReportingTaskPOVs(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingTaskReport CreateReportingTaskReport(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingTaskReport obj = m_Root.Cache.GetObject(ID) as ReportingTaskReport;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingTaskReport(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingTaskReportHistories CreateReportingTaskReportHistories(Root root, DataObjectBase Parent)
        {
            ReportingTaskReportHistories coll = m_FactoryProject.CreateReportingTaskReportHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingTaskReportHistory CreateReportingTaskReportHistory(Root root, DataObjectBase Parent)
        {
            ReportingTaskReportHistory obj = m_FactoryProject.CreateReportingTaskReportHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingTaskReports CreateReportingTaskReports(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingTaskReports obj = m_FactoryProject.CreateReportingTaskReports(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingType CreateReportingType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingType obj = m_Root.Cache.GetObject(ID) as ReportingType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingTypes CreateReportingTypes(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingTypes obj = m_FactoryProject.CreateReportingTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingUserPermission CreateReportingUserPermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingUserPermission obj = m_Root.Cache.GetObject(ID) as ReportingUserPermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingUserPermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingUserPermissionHistories CreateReportingUserPermissionHistories(Root root, DataObjectBase Parent)
        {
            ReportingUserPermissionHistories coll = m_FactoryProject.CreateReportingUserPermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingUserPermissionHistory CreateReportingUserPermissionHistory(Root root, DataObjectBase Parent)
        {
            ReportingUserPermissionHistory obj = m_FactoryProject.CreateReportingUserPermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingUserPermissions CreateReportingUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingUserPermissions obj = m_FactoryProject.CreateReportingUserPermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal ReportingUserSetting CreateReportingUserSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            ReportingUserSetting obj = m_Root.Cache.GetObject(ID) as ReportingUserSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateReportingUserSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal ReportingUserSettingHistories CreateReportingUserSettingHistories(Root root, DataObjectBase Parent)
        {
            ReportingUserSettingHistories coll = m_FactoryProject.CreateReportingUserSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal ReportingUserSettingHistory CreateReportingUserSettingHistory(Root root, DataObjectBase Parent)
        {
            ReportingUserSettingHistory obj = m_FactoryProject.CreateReportingUserSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal ReportingUserSettings CreateReportingUserSettings(DataObjectBase Parent, bool ReadOnly)
        {
            ReportingUserSettings obj = m_FactoryProject.CreateReportingUserSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal Reportings CreateReportings(DataObjectBase Parent, bool ReadOnly)
        {
            Reportings obj = m_FactoryProject.CreateReportings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal RepositoryRole CreateRepositoryRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            RepositoryRole obj = m_Root.Cache.GetObject(ID) as RepositoryRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateRepositoryRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal RepositoryRoleHistories CreateRepositoryRoleHistories(Root root, DataObjectBase Parent)
        {
            RepositoryRoleHistories coll = m_FactoryProject.CreateRepositoryRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal RepositoryRoleHistory CreateRepositoryRoleHistory(Root root, DataObjectBase Parent)
        {
            RepositoryRoleHistory obj = m_FactoryProject.CreateRepositoryRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal RepositoryRolePermission CreateRepositoryRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            RepositoryRolePermission obj = m_Root.Cache.GetObject(ID) as RepositoryRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateRepositoryRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal RepositoryRolePermissionHistories CreateRepositoryRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            RepositoryRolePermissionHistories coll = m_FactoryProject.CreateRepositoryRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal RepositoryRolePermissionHistory CreateRepositoryRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            RepositoryRolePermissionHistory obj = m_FactoryProject.CreateRepositoryRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal RepositoryRolePermissions CreateRepositoryRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            RepositoryRolePermissions obj = m_FactoryProject.CreateRepositoryRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal RepositoryRoles CreateRepositoryRoles(DataObjectBase Parent, bool ReadOnly)
        {
            RepositoryRoles obj = m_FactoryProject.CreateRepositoryRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal Setting CreateSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            Setting obj = m_Root.Cache.GetObject(ID) as Setting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SettingAuthenticationLevel CreateSettingAuthenticationLevel(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SettingAuthenticationLevel obj = m_Root.Cache.GetObject(ID) as SettingAuthenticationLevel;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSettingAuthenticationLevel(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SettingAuthenticationLevels CreateSettingAuthenticationLevels(DataObjectBase Parent, bool ReadOnly)
        {
            SettingAuthenticationLevels obj = m_FactoryProject.CreateSettingAuthenticationLevels(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SettingDataType CreateSettingDataType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SettingDataType obj = m_Root.Cache.GetObject(ID) as SettingDataType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSettingDataType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SettingDataTypes CreateSettingDataTypes(DataObjectBase Parent, bool ReadOnly)
        {
            SettingDataTypes obj = m_FactoryProject.CreateSettingDataTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SettingType CreateSettingType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SettingType obj = m_Root.Cache.GetObject(ID) as SettingType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSettingType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SettingTypes CreateSettingTypes(DataObjectBase Parent, bool ReadOnly)
        {
            SettingTypes obj = m_FactoryProject.CreateSettingTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SettingValue CreateSettingValue(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SettingValue obj = m_Root.Cache.GetObject(ID) as SettingValue;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSettingValue(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SettingValueHistories CreateSettingValueHistories(Root root, DataObjectBase Parent)
        {
            SettingValueHistories coll = m_FactoryProject.CreateSettingValueHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SettingValueHistory CreateSettingValueHistory(Root root, DataObjectBase Parent)
        {
            SettingValueHistory obj = m_FactoryProject.CreateSettingValueHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SettingValues CreateSettingValues(DataObjectBase Parent, bool ReadOnly)
        {
            SettingValues obj = m_FactoryProject.CreateSettingValues(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal Settings CreateSettings(DataObjectBase Parent, bool ReadOnly)
        {
            Settings obj = m_FactoryProject.CreateSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoCustomGroup CreateSsoCustomGroup(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoCustomGroup obj = m_Root.Cache.GetObject(ID) as SsoCustomGroup;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoCustomGroup(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoCustomGroupManualGroup CreateSsoCustomGroupManualGroup(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoCustomGroupManualGroup obj = m_Root.Cache.GetObject(ID) as SsoCustomGroupManualGroup;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoCustomGroupManualGroup(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoCustomGroupManualGroupHistories CreateSsoCustomGroupManualGroupHistories(Root root, DataObjectBase Parent)
        {
            SsoCustomGroupManualGroupHistories coll = m_FactoryProject.CreateSsoCustomGroupManualGroupHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoCustomGroupManualGroupHistory CreateSsoCustomGroupManualGroupHistory(Root root, DataObjectBase Parent)
        {
            SsoCustomGroupManualGroupHistory obj = m_FactoryProject.CreateSsoCustomGroupManualGroupHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoCustomGroupManualGroups CreateSsoCustomGroupManualGroups(DataObjectBase Parent, bool ReadOnly)
        {
            SsoCustomGroupManualGroups obj = m_FactoryProject.CreateSsoCustomGroupManualGroups(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoCustomGroupPropertyValue CreateSsoCustomGroupPropertyValue(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoCustomGroupPropertyValue obj = m_Root.Cache.GetObject(ID) as SsoCustomGroupPropertyValue;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoCustomGroupPropertyValue(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoCustomGroupPropertyValueHistories CreateSsoCustomGroupPropertyValueHistories(Root root, DataObjectBase Parent)
        {
            SsoCustomGroupPropertyValueHistories coll = m_FactoryProject.CreateSsoCustomGroupPropertyValueHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoCustomGroupPropertyValueHistory CreateSsoCustomGroupPropertyValueHistory(Root root, DataObjectBase Parent)
        {
            SsoCustomGroupPropertyValueHistory obj = m_FactoryProject.CreateSsoCustomGroupPropertyValueHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoCustomGroupRole CreateSsoCustomGroupRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoCustomGroupRole obj = m_Root.Cache.GetObject(ID) as SsoCustomGroupRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoCustomGroupRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoCustomGroupRoleHistories CreateSsoCustomGroupRoleHistories(Root root, DataObjectBase Parent)
        {
            SsoCustomGroupRoleHistories coll = m_FactoryProject.CreateSsoCustomGroupRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoCustomGroupRoleHistory CreateSsoCustomGroupRoleHistory(Root root, DataObjectBase Parent)
        {
            SsoCustomGroupRoleHistory obj = m_FactoryProject.CreateSsoCustomGroupRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoCustomGroupRoles CreateSsoCustomGroupRoles(DataObjectBase Parent, bool ReadOnly)
        {
            SsoCustomGroupRoles obj = m_FactoryProject.CreateSsoCustomGroupRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoCustomGroups CreateSsoCustomGroups(DataObjectBase Parent, bool ReadOnly)
        {
            SsoCustomGroups obj = m_FactoryProject.CreateSsoCustomGroups(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoCustomUser CreateSsoCustomUser(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoCustomUser obj = m_Root.Cache.GetObject(ID) as SsoCustomUser;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoCustomUser(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoCustomUserHistories CreateSsoCustomUserHistories(Root root, DataObjectBase Parent)
        {
            SsoCustomUserHistories coll = m_FactoryProject.CreateSsoCustomUserHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoCustomUserHistory CreateSsoCustomUserHistory(Root root, DataObjectBase Parent)
        {
            SsoCustomUserHistory obj = m_FactoryProject.CreateSsoCustomUserHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoCustomUserManualGroup CreateSsoCustomUserManualGroup(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoCustomUserManualGroup obj = m_Root.Cache.GetObject(ID) as SsoCustomUserManualGroup;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoCustomUserManualGroup(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoCustomUserManualGroupHistories CreateSsoCustomUserManualGroupHistories(Root root, DataObjectBase Parent)
        {
            SsoCustomUserManualGroupHistories coll = m_FactoryProject.CreateSsoCustomUserManualGroupHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoCustomUserManualGroupHistory CreateSsoCustomUserManualGroupHistory(Root root, DataObjectBase Parent)
        {
            SsoCustomUserManualGroupHistory obj = m_FactoryProject.CreateSsoCustomUserManualGroupHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoCustomUserManualGroups CreateSsoCustomUserManualGroups(DataObjectBase Parent, bool ReadOnly)
        {
            SsoCustomUserManualGroups obj = m_FactoryProject.CreateSsoCustomUserManualGroups(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoCustomUserPropertyValue CreateSsoCustomUserPropertyValue(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoCustomUserPropertyValue obj = m_Root.Cache.GetObject(ID) as SsoCustomUserPropertyValue;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoCustomUserPropertyValue(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoCustomUserRole CreateSsoCustomUserRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoCustomUserRole obj = m_Root.Cache.GetObject(ID) as SsoCustomUserRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoCustomUserRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoCustomUserRoleHistories CreateSsoCustomUserRoleHistories(Root root, DataObjectBase Parent)
        {
            SsoCustomUserRoleHistories coll = m_FactoryProject.CreateSsoCustomUserRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoCustomUserRoleHistory CreateSsoCustomUserRoleHistory(Root root, DataObjectBase Parent)
        {
            SsoCustomUserRoleHistory obj = m_FactoryProject.CreateSsoCustomUserRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoCustomUserRoles CreateSsoCustomUserRoles(DataObjectBase Parent, bool ReadOnly)
        {
            SsoCustomUserRoles obj = m_FactoryProject.CreateSsoCustomUserRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoCustomUsers CreateSsoCustomUsers(DataObjectBase Parent, bool ReadOnly)
        {
            SsoCustomUsers obj = m_FactoryProject.CreateSsoCustomUsers(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoGlobalPropertyValue CreateSsoGlobalPropertyValue(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoGlobalPropertyValue obj = m_Root.Cache.GetObject(ID) as SsoGlobalPropertyValue;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoGlobalPropertyValue(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoGlobalPropertyValueHistories CreateSsoGlobalPropertyValueHistories(Root root, DataObjectBase Parent)
        {
            SsoGlobalPropertyValueHistories coll = m_FactoryProject.CreateSsoGlobalPropertyValueHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoGlobalPropertyValueHistory CreateSsoGlobalPropertyValueHistory(Root root, DataObjectBase Parent)
        {
            SsoGlobalPropertyValueHistory obj = m_FactoryProject.CreateSsoGlobalPropertyValueHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoManualGroup CreateSsoManualGroup(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoManualGroup obj = m_Root.Cache.GetObject(ID) as SsoManualGroup;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoManualGroup(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoManualGroupHistories CreateSsoManualGroupHistories(Root root, DataObjectBase Parent)
        {
            SsoManualGroupHistories coll = m_FactoryProject.CreateSsoManualGroupHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoManualGroupHistory CreateSsoManualGroupHistory(Root root, DataObjectBase Parent)
        {
            SsoManualGroupHistory obj = m_FactoryProject.CreateSsoManualGroupHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoManualGroupPropertyValue CreateSsoManualGroupPropertyValue(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoManualGroupPropertyValue obj = m_Root.Cache.GetObject(ID) as SsoManualGroupPropertyValue;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoManualGroupPropertyValue(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoManualGroupPropertyValues CreateSsoManualGroupPropertyValues(DataObjectBase Parent, bool ReadOnly)
        {
            SsoManualGroupPropertyValues obj = m_FactoryProject.CreateSsoManualGroupPropertyValues(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoManualGroupRole CreateSsoManualGroupRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoManualGroupRole obj = m_Root.Cache.GetObject(ID) as SsoManualGroupRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoManualGroupRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoManualGroupRoleHistories CreateSsoManualGroupRoleHistories(Root root, DataObjectBase Parent)
        {
            SsoManualGroupRoleHistories coll = m_FactoryProject.CreateSsoManualGroupRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoManualGroupRoleHistory CreateSsoManualGroupRoleHistory(Root root, DataObjectBase Parent)
        {
            SsoManualGroupRoleHistory obj = m_FactoryProject.CreateSsoManualGroupRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoManualGroupRoles CreateSsoManualGroupRoles(DataObjectBase Parent, bool ReadOnly)
        {
            SsoManualGroupRoles obj = m_FactoryProject.CreateSsoManualGroupRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoManualGroups CreateSsoManualGroups(DataObjectBase Parent, bool ReadOnly)
        {
            SsoManualGroups obj = m_FactoryProject.CreateSsoManualGroups(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoManualUser CreateSsoManualUser(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoManualUser obj = m_Root.Cache.GetObject(ID) as SsoManualUser;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoManualUser(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoManualUserHistories CreateSsoManualUserHistories(Root root, DataObjectBase Parent)
        {
            SsoManualUserHistories coll = m_FactoryProject.CreateSsoManualUserHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoManualUserHistory CreateSsoManualUserHistory(Root root, DataObjectBase Parent)
        {
            SsoManualUserHistory obj = m_FactoryProject.CreateSsoManualUserHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoManualUserManualGroup CreateSsoManualUserManualGroup(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoManualUserManualGroup obj = m_Root.Cache.GetObject(ID) as SsoManualUserManualGroup;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoManualUserManualGroup(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoManualUserManualGroupHistories CreateSsoManualUserManualGroupHistories(Root root, DataObjectBase Parent)
        {
            SsoManualUserManualGroupHistories coll = m_FactoryProject.CreateSsoManualUserManualGroupHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoManualUserManualGroupHistory CreateSsoManualUserManualGroupHistory(Root root, DataObjectBase Parent)
        {
            SsoManualUserManualGroupHistory obj = m_FactoryProject.CreateSsoManualUserManualGroupHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoManualUserManualGroups CreateSsoManualUserManualGroups(DataObjectBase Parent, bool ReadOnly)
        {
            SsoManualUserManualGroups obj = m_FactoryProject.CreateSsoManualUserManualGroups(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoManualUserPropertyValue CreateSsoManualUserPropertyValue(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoManualUserPropertyValue obj = m_Root.Cache.GetObject(ID) as SsoManualUserPropertyValue;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoManualUserPropertyValue(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoManualUserPropertyValueHistories CreateSsoManualUserPropertyValueHistories(Root root, DataObjectBase Parent)
        {
            SsoManualUserPropertyValueHistories coll = m_FactoryProject.CreateSsoManualUserPropertyValueHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoManualUserPropertyValueHistory CreateSsoManualUserPropertyValueHistory(Root root, DataObjectBase Parent)
        {
            SsoManualUserPropertyValueHistory obj = m_FactoryProject.CreateSsoManualUserPropertyValueHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoManualUserRole CreateSsoManualUserRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoManualUserRole obj = m_Root.Cache.GetObject(ID) as SsoManualUserRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoManualUserRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoManualUserRoleHistories CreateSsoManualUserRoleHistories(Root root, DataObjectBase Parent)
        {
            SsoManualUserRoleHistories coll = m_FactoryProject.CreateSsoManualUserRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoManualUserRoleHistory CreateSsoManualUserRoleHistory(Root root, DataObjectBase Parent)
        {
            SsoManualUserRoleHistory obj = m_FactoryProject.CreateSsoManualUserRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoManualUserRoles CreateSsoManualUserRoles(DataObjectBase Parent, bool ReadOnly)
        {
            SsoManualUserRoles obj = m_FactoryProject.CreateSsoManualUserRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoManualUsers CreateSsoManualUsers(DataObjectBase Parent, bool ReadOnly)
        {
            SsoManualUsers obj = m_FactoryProject.CreateSsoManualUsers(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoPermission CreateSsoPermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoPermission obj = m_Root.Cache.GetObject(ID) as SsoPermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoPermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoPermissionHistories CreateSsoPermissionHistories(Root root, DataObjectBase Parent)
        {
            SsoPermissionHistories coll = m_FactoryProject.CreateSsoPermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoPermissionHistory CreateSsoPermissionHistory(Root root, DataObjectBase Parent)
        {
            SsoPermissionHistory obj = m_FactoryProject.CreateSsoPermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoPermissions CreateSsoPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            SsoPermissions obj = m_FactoryProject.CreateSsoPermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoPropertyDataType CreateSsoPropertyDataType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoPropertyDataType obj = m_Root.Cache.GetObject(ID) as SsoPropertyDataType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoPropertyDataType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoPropertyDataTypes CreateSsoPropertyDataTypes(DataObjectBase Parent, bool ReadOnly)
        {
            SsoPropertyDataTypes obj = m_FactoryProject.CreateSsoPropertyDataTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoPropertyDefinition CreateSsoPropertyDefinition(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoPropertyDefinition obj = m_Root.Cache.GetObject(ID) as SsoPropertyDefinition;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoPropertyDefinition(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoPropertyDefinitionHistories CreateSsoPropertyDefinitionHistories(Root root, DataObjectBase Parent)
        {
            SsoPropertyDefinitionHistories coll = m_FactoryProject.CreateSsoPropertyDefinitionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoPropertyDefinitionHistory CreateSsoPropertyDefinitionHistory(Root root, DataObjectBase Parent)
        {
            SsoPropertyDefinitionHistory obj = m_FactoryProject.CreateSsoPropertyDefinitionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoPropertyDefinitionSet CreateSsoPropertyDefinitionSet(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoPropertyDefinitionSet obj = m_Root.Cache.GetObject(ID) as SsoPropertyDefinitionSet;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoPropertyDefinitionSet(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoPropertyDefinitionSetHistories CreateSsoPropertyDefinitionSetHistories(Root root, DataObjectBase Parent)
        {
            SsoPropertyDefinitionSetHistories coll = m_FactoryProject.CreateSsoPropertyDefinitionSetHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoPropertyDefinitionSetHistory CreateSsoPropertyDefinitionSetHistory(Root root, DataObjectBase Parent)
        {
            SsoPropertyDefinitionSetHistory obj = m_FactoryProject.CreateSsoPropertyDefinitionSetHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoPropertyDefinitionSets CreateSsoPropertyDefinitionSets(DataObjectBase Parent, bool ReadOnly)
        {
            SsoPropertyDefinitionSets obj = m_FactoryProject.CreateSsoPropertyDefinitionSets(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoPropertyDefinitions CreateSsoPropertyDefinitions(DataObjectBase Parent, bool ReadOnly)
        {
            SsoPropertyDefinitions obj = m_FactoryProject.CreateSsoPropertyDefinitions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoProvider CreateSsoProvider(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoProvider obj = m_Root.Cache.GetObject(ID) as SsoProvider;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoProvider(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoProviderEntry CreateSsoProviderEntry(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoProviderEntry obj = m_Root.Cache.GetObject(ID) as SsoProviderEntry;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoProviderEntry(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoProviderEntryHistories CreateSsoProviderEntryHistories(Root root, DataObjectBase Parent)
        {
            SsoProviderEntryHistories coll = m_FactoryProject.CreateSsoProviderEntryHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoProviderEntryHistory CreateSsoProviderEntryHistory(Root root, DataObjectBase Parent)
        {
            SsoProviderEntryHistory obj = m_FactoryProject.CreateSsoProviderEntryHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoProviderHistories CreateSsoProviderHistories(Root root, DataObjectBase Parent)
        {
            SsoProviderHistories coll = m_FactoryProject.CreateSsoProviderHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoProviderHistory CreateSsoProviderHistory(Root root, DataObjectBase Parent)
        {
            SsoProviderHistory obj = m_FactoryProject.CreateSsoProviderHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoRole CreateSsoRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoRole obj = m_Root.Cache.GetObject(ID) as SsoRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoRoleHistories CreateSsoRoleHistories(Root root, DataObjectBase Parent)
        {
            SsoRoleHistories coll = m_FactoryProject.CreateSsoRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoRoleHistory CreateSsoRoleHistory(Root root, DataObjectBase Parent)
        {
            SsoRoleHistory obj = m_FactoryProject.CreateSsoRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoRolePermission CreateSsoRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoRolePermission obj = m_Root.Cache.GetObject(ID) as SsoRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal SsoRolePermissionHistories CreateSsoRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            SsoRolePermissionHistories coll = m_FactoryProject.CreateSsoRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal SsoRolePermissionHistory CreateSsoRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            SsoRolePermissionHistory obj = m_FactoryProject.CreateSsoRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal SsoRolePermissions CreateSsoRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            SsoRolePermissions obj = m_FactoryProject.CreateSsoRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoRoles CreateSsoRoles(DataObjectBase Parent, bool ReadOnly)
        {
            SsoRoles obj = m_FactoryProject.CreateSsoRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal SsoSetting CreateSsoSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            SsoSetting obj = m_Root.Cache.GetObject(ID) as SsoSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateSsoSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal Test CreateTest(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            Test obj = m_Root.Cache.GetObject(ID) as Test;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateTest(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal TestHistories CreateTestHistories(Root root, DataObjectBase Parent)
        {
            TestHistories coll = m_FactoryProject.CreateTestHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal TestHistory CreateTestHistory(Root root, DataObjectBase Parent)
        {
            TestHistory obj = m_FactoryProject.CreateTestHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFramework CreateVisualFramework(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFramework obj = m_Root.Cache.GetObject(ID) as VisualFramework;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFramework(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkAction CreateVisualFrameworkAction(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkAction obj = m_Root.Cache.GetObject(ID) as VisualFrameworkAction;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkAction(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkActionHistories CreateVisualFrameworkActionHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkActionHistories coll = m_FactoryProject.CreateVisualFrameworkActionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkActionHistory CreateVisualFrameworkActionHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkActionHistory obj = m_FactoryProject.CreateVisualFrameworkActionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkActions CreateVisualFrameworkActions(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkActions obj = m_FactoryProject.CreateVisualFrameworkActions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkHistories CreateVisualFrameworkHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkHistories coll = m_FactoryProject.CreateVisualFrameworkHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkHistory CreateVisualFrameworkHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkHistory obj = m_FactoryProject.CreateVisualFrameworkHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkIconSubsystemLink CreateVisualFrameworkIconSubsystemLink(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkIconSubsystemLink obj = m_Root.Cache.GetObject(ID) as VisualFrameworkIconSubsystemLink;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkIconSubsystemLink(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkIconSubsystemLinkHistories CreateVisualFrameworkIconSubsystemLinkHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkIconSubsystemLinkHistories coll = m_FactoryProject.CreateVisualFrameworkIconSubsystemLinkHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkIconSubsystemLinkHistory CreateVisualFrameworkIconSubsystemLinkHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkIconSubsystemLinkHistory obj = m_FactoryProject.CreateVisualFrameworkIconSubsystemLinkHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkIconSubsystemLinks CreateVisualFrameworkIconSubsystemLinks(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkIconSubsystemLinks obj = m_FactoryProject.CreateVisualFrameworkIconSubsystemLinks(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkMainMenu CreateVisualFrameworkMainMenu(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkMainMenu obj = m_Root.Cache.GetObject(ID) as VisualFrameworkMainMenu;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkMainMenu(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkMainMenuHistories CreateVisualFrameworkMainMenuHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkMainMenuHistories coll = m_FactoryProject.CreateVisualFrameworkMainMenuHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkMainMenuHistory CreateVisualFrameworkMainMenuHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkMainMenuHistory obj = m_FactoryProject.CreateVisualFrameworkMainMenuHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkMainMenus CreateVisualFrameworkMainMenus(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkMainMenus obj = m_FactoryProject.CreateVisualFrameworkMainMenus(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkMenu CreateVisualFrameworkMenu(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkMenu obj = m_Root.Cache.GetObject(ID) as VisualFrameworkMenu;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkMenu(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkMenuAction CreateVisualFrameworkMenuAction(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkMenuAction obj = m_Root.Cache.GetObject(ID) as VisualFrameworkMenuAction;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkMenuAction(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkMenuActionHistories CreateVisualFrameworkMenuActionHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkMenuActionHistories coll = m_FactoryProject.CreateVisualFrameworkMenuActionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkMenuActionHistory CreateVisualFrameworkMenuActionHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkMenuActionHistory obj = m_FactoryProject.CreateVisualFrameworkMenuActionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkMenuActions CreateVisualFrameworkMenuActions(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkMenuActions obj = m_FactoryProject.CreateVisualFrameworkMenuActions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkMenuHistories CreateVisualFrameworkMenuHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkMenuHistories coll = m_FactoryProject.CreateVisualFrameworkMenuHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkMenuHistory CreateVisualFrameworkMenuHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkMenuHistory obj = m_FactoryProject.CreateVisualFrameworkMenuHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkMenuItem CreateVisualFrameworkMenuItem(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkMenuItem obj = m_Root.Cache.GetObject(ID) as VisualFrameworkMenuItem;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkMenuItem(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkMenuItemAction CreateVisualFrameworkMenuItemAction(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkMenuItemAction obj = m_Root.Cache.GetObject(ID) as VisualFrameworkMenuItemAction;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkMenuItemAction(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkMenuItemActionHistories CreateVisualFrameworkMenuItemActionHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkMenuItemActionHistories coll = m_FactoryProject.CreateVisualFrameworkMenuItemActionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkMenuItemActionHistory CreateVisualFrameworkMenuItemActionHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkMenuItemActionHistory obj = m_FactoryProject.CreateVisualFrameworkMenuItemActionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkMenuItemActions CreateVisualFrameworkMenuItemActions(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkMenuItemActions obj = m_FactoryProject.CreateVisualFrameworkMenuItemActions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkMenuItemHistories CreateVisualFrameworkMenuItemHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkMenuItemHistories coll = m_FactoryProject.CreateVisualFrameworkMenuItemHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkMenuItemHistory CreateVisualFrameworkMenuItemHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkMenuItemHistory obj = m_FactoryProject.CreateVisualFrameworkMenuItemHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkMenuItems CreateVisualFrameworkMenuItems(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkMenuItems obj = m_FactoryProject.CreateVisualFrameworkMenuItems(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkMenus CreateVisualFrameworkMenus(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkMenus obj = m_FactoryProject.CreateVisualFrameworkMenus(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkPreferredRole CreateVisualFrameworkPreferredRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkPreferredRole obj = m_Root.Cache.GetObject(ID) as VisualFrameworkPreferredRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkPreferredRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkPreferredRoleHistories CreateVisualFrameworkPreferredRoleHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkPreferredRoleHistories coll = m_FactoryProject.CreateVisualFrameworkPreferredRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkPreferredRoleHistory CreateVisualFrameworkPreferredRoleHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkPreferredRoleHistory obj = m_FactoryProject.CreateVisualFrameworkPreferredRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkPreferredRoles CreateVisualFrameworkPreferredRoles(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkPreferredRoles obj = m_FactoryProject.CreateVisualFrameworkPreferredRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkRegisterredRolePermission CreateVisualFrameworkRegisterredRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkRegisterredRolePermission obj = m_Root.Cache.GetObject(ID) as VisualFrameworkRegisterredRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkRegisterredRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkRegisterredRolePermissionHistories CreateVisualFrameworkRegisterredRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkRegisterredRolePermissionHistories coll = m_FactoryProject.CreateVisualFrameworkRegisterredRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkRegisterredRolePermissionHistory CreateVisualFrameworkRegisterredRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkRegisterredRolePermissionHistory obj = m_FactoryProject.CreateVisualFrameworkRegisterredRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkRegisterredRolePermissions CreateVisualFrameworkRegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkRegisterredRolePermissions obj = m_FactoryProject.CreateVisualFrameworkRegisterredRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkRole CreateVisualFrameworkRole(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkRole obj = m_Root.Cache.GetObject(ID) as VisualFrameworkRole;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkRole(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkRoleAuthorizationObject CreateVisualFrameworkRoleAuthorizationObject(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkRoleAuthorizationObject obj = m_Root.Cache.GetObject(ID) as VisualFrameworkRoleAuthorizationObject;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkRoleAuthorizationObject(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkRoleAuthorizationObjectHistories CreateVisualFrameworkRoleAuthorizationObjectHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkRoleAuthorizationObjectHistories coll = m_FactoryProject.CreateVisualFrameworkRoleAuthorizationObjectHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkRoleAuthorizationObjectHistory CreateVisualFrameworkRoleAuthorizationObjectHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkRoleAuthorizationObjectHistory obj = m_FactoryProject.CreateVisualFrameworkRoleAuthorizationObjectHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkRoleAuthorizationObjects CreateVisualFrameworkRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkRoleAuthorizationObjects obj = m_FactoryProject.CreateVisualFrameworkRoleAuthorizationObjects(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkRoleHistories CreateVisualFrameworkRoleHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkRoleHistories coll = m_FactoryProject.CreateVisualFrameworkRoleHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkRoleHistory CreateVisualFrameworkRoleHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkRoleHistory obj = m_FactoryProject.CreateVisualFrameworkRoleHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkRolePermission CreateVisualFrameworkRolePermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkRolePermission obj = m_Root.Cache.GetObject(ID) as VisualFrameworkRolePermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkRolePermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkRolePermissionHistories CreateVisualFrameworkRolePermissionHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkRolePermissionHistories coll = m_FactoryProject.CreateVisualFrameworkRolePermissionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkRolePermissionHistory CreateVisualFrameworkRolePermissionHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkRolePermissionHistory obj = m_FactoryProject.CreateVisualFrameworkRolePermissionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkRolePermissions CreateVisualFrameworkRolePermissions(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkRolePermissions obj = m_FactoryProject.CreateVisualFrameworkRolePermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkRoleSetting CreateVisualFrameworkRoleSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkRoleSetting obj = m_Root.Cache.GetObject(ID) as VisualFrameworkRoleSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkRoleSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkRoleSettingHistories CreateVisualFrameworkRoleSettingHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkRoleSettingHistories coll = m_FactoryProject.CreateVisualFrameworkRoleSettingHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkRoleSettingHistory CreateVisualFrameworkRoleSettingHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkRoleSettingHistory obj = m_FactoryProject.CreateVisualFrameworkRoleSettingHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkRoleSettings CreateVisualFrameworkRoleSettings(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkRoleSettings obj = m_FactoryProject.CreateVisualFrameworkRoleSettings(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkRoles CreateVisualFrameworkRoles(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkRoles obj = m_FactoryProject.CreateVisualFrameworkRoles(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkStatusBarItem CreateVisualFrameworkStatusBarItem(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkStatusBarItem obj = m_Root.Cache.GetObject(ID) as VisualFrameworkStatusBarItem;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkStatusBarItem(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkStatusBarItemAction CreateVisualFrameworkStatusBarItemAction(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkStatusBarItemAction obj = m_Root.Cache.GetObject(ID) as VisualFrameworkStatusBarItemAction;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkStatusBarItemAction(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkStatusBarItemActionHistories CreateVisualFrameworkStatusBarItemActionHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkStatusBarItemActionHistories coll = m_FactoryProject.CreateVisualFrameworkStatusBarItemActionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkStatusBarItemActionHistory CreateVisualFrameworkStatusBarItemActionHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkStatusBarItemActionHistory obj = m_FactoryProject.CreateVisualFrameworkStatusBarItemActionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkStatusBarItemActions CreateVisualFrameworkStatusBarItemActions(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkStatusBarItemActions obj = m_FactoryProject.CreateVisualFrameworkStatusBarItemActions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkStatusBarItemType CreateVisualFrameworkStatusBarItemType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkStatusBarItemType obj = m_Root.Cache.GetObject(ID) as VisualFrameworkStatusBarItemType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkStatusBarItemType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkStatusBarItemTypes CreateVisualFrameworkStatusBarItemTypes(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkStatusBarItemTypes obj = m_FactoryProject.CreateVisualFrameworkStatusBarItemTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkStatusBarItems CreateVisualFrameworkStatusBarItems(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkStatusBarItems obj = m_FactoryProject.CreateVisualFrameworkStatusBarItems(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkSubSystem CreateVisualFrameworkSubSystem(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkSubSystem obj = m_Root.Cache.GetObject(ID) as VisualFrameworkSubSystem;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkSubSystem(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkSubSystemHistories CreateVisualFrameworkSubSystemHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkSubSystemHistories coll = m_FactoryProject.CreateVisualFrameworkSubSystemHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkSubSystemHistory CreateVisualFrameworkSubSystemHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkSubSystemHistory obj = m_FactoryProject.CreateVisualFrameworkSubSystemHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkSubSystems CreateVisualFrameworkSubSystems(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkSubSystems obj = m_FactoryProject.CreateVisualFrameworkSubSystems(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkToolBar CreateVisualFrameworkToolBar(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkToolBar obj = m_Root.Cache.GetObject(ID) as VisualFrameworkToolBar;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkToolBar(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkToolBarHistories CreateVisualFrameworkToolBarHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkToolBarHistories coll = m_FactoryProject.CreateVisualFrameworkToolBarHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkToolBarHistory CreateVisualFrameworkToolBarHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkToolBarHistory obj = m_FactoryProject.CreateVisualFrameworkToolBarHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkToolBarItem CreateVisualFrameworkToolBarItem(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkToolBarItem obj = m_Root.Cache.GetObject(ID) as VisualFrameworkToolBarItem;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkToolBarItem(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkToolBarItemHistories CreateVisualFrameworkToolBarItemHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkToolBarItemHistories coll = m_FactoryProject.CreateVisualFrameworkToolBarItemHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkToolBarItemHistory CreateVisualFrameworkToolBarItemHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkToolBarItemHistory obj = m_FactoryProject.CreateVisualFrameworkToolBarItemHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkToolBarItemType CreateVisualFrameworkToolBarItemType(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkToolBarItemType obj = m_Root.Cache.GetObject(ID) as VisualFrameworkToolBarItemType;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkToolBarItemType(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkToolBarItemTypes CreateVisualFrameworkToolBarItemTypes(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkToolBarItemTypes obj = m_FactoryProject.CreateVisualFrameworkToolBarItemTypes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkToolBarItems CreateVisualFrameworkToolBarItems(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkToolBarItems obj = m_FactoryProject.CreateVisualFrameworkToolBarItems(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkToolBars CreateVisualFrameworkToolBars(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkToolBars obj = m_FactoryProject.CreateVisualFrameworkToolBars(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkTreeNode CreateVisualFrameworkTreeNode(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkTreeNode obj = m_Root.Cache.GetObject(ID) as VisualFrameworkTreeNode;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkTreeNode(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkTreeNodeAction CreateVisualFrameworkTreeNodeAction(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkTreeNodeAction obj = m_Root.Cache.GetObject(ID) as VisualFrameworkTreeNodeAction;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkTreeNodeAction(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkTreeNodeActionHistories CreateVisualFrameworkTreeNodeActionHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkTreeNodeActionHistories coll = m_FactoryProject.CreateVisualFrameworkTreeNodeActionHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkTreeNodeActionHistory CreateVisualFrameworkTreeNodeActionHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkTreeNodeActionHistory obj = m_FactoryProject.CreateVisualFrameworkTreeNodeActionHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkTreeNodeActions CreateVisualFrameworkTreeNodeActions(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkTreeNodeActions obj = m_FactoryProject.CreateVisualFrameworkTreeNodeActions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkTreeNodeHistories CreateVisualFrameworkTreeNodeHistories(Root root, DataObjectBase Parent)
        {
            VisualFrameworkTreeNodeHistories coll = m_FactoryProject.CreateVisualFrameworkTreeNodeHistories();
            if (coll != null)
            {
                coll.Init(root, Parent);
                m_ObjectCountProject++;
            }
            return coll;
        }
        internal VisualFrameworkTreeNodeHistory CreateVisualFrameworkTreeNodeHistory(Root root, DataObjectBase Parent)
        {
            VisualFrameworkTreeNodeHistory obj = m_FactoryProject.CreateVisualFrameworkTreeNodeHistory(Parent);
            if (obj != null)
            {
                obj.SetRoot(root);
                m_ObjectCountProject++;
            }
            return obj;
        }
        internal VisualFrameworkTreeNodes CreateVisualFrameworkTreeNodes(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkTreeNodes obj = m_FactoryProject.CreateVisualFrameworkTreeNodes(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkUserPermission CreateVisualFrameworkUserPermission(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkUserPermission obj = m_Root.Cache.GetObject(ID) as VisualFrameworkUserPermission;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkUserPermission(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworkUserPermissions CreateVisualFrameworkUserPermissions(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworkUserPermissions obj = m_FactoryProject.CreateVisualFrameworkUserPermissions(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
        internal VisualFrameworkUserSetting CreateVisualFrameworkUserSetting(System.Guid ID, DataCollectionBase Parent, bool ReadOnly)
        {
            VisualFrameworkUserSetting obj = m_Root.Cache.GetObject(ID) as VisualFrameworkUserSetting;
            if (obj == null)
            {
                obj = m_FactoryProject.CreateVisualFrameworkUserSetting(Parent, ReadOnly);
                if (obj != null)
                {
                    m_ObjectCountProject++;
                    obj.Root(m_Root);
                    obj.Identification(ID);
                    m_Root.Cache.AddObject(obj);
                }
            }
            return obj;
        }
        internal VisualFrameworks CreateVisualFrameworks(DataObjectBase Parent, bool ReadOnly)
        {
            VisualFrameworks obj = m_FactoryProject.CreateVisualFrameworks(Parent, ReadOnly);
            if (obj != null)
            {
                m_ObjectCountProject++;
                obj.Root(m_Root);
                obj.Identification(Guid.NewGuid());
                m_Root.Cache.AddObject(obj);
            }
            return obj;
        }
    }
}

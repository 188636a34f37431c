using System;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Identifications of permission types.
    /// </summary>
    /// <remarks>Do not use this class in conjunction with <see cref="DataObjectPermissions"/> since you won't get proper
    /// ordering of permissions (as in the Administration application).</remarks>
    public class PermissionTypeID   
    {
        /// <summary>
        /// The private constructor means this is used only for its static IDs.
        /// </summary>
        private PermissionTypeID(){}

        /// <summary>“Alea” permission type ID.</summary>
        public static readonly System.Guid AleaPermission = new System.Guid("9b23562e-be72-4cdf-a97c-d5cd65660d8c");
        /// <summary>“Application Data” permission type ID.</summary>
        public static readonly System.Guid ApplicationDataPermission = new System.Guid("f5c5d539-d8e6-42a6-8364-bb9c5df012bf");
        /// <summary>“Model” permission type ID.</summary>
        public static readonly System.Guid ModelPermission = new System.Guid("c16f1935-5039-416c-9057-c5d4a6acd0d3");
        /// <summary>“Object” permission type ID.</summary>
        public static readonly System.Guid ObjectPermission = new System.Guid("2b0a30ea-e817-419a-9f18-067f9b658aa0");
        /// <summary>“Planning” permission type ID.</summary>
        public static readonly System.Guid PlanningPermission = new System.Guid("8566b8cb-1951-4aed-959b-24c531ce7cd0");
        /// <summary>“Project” permission type ID.</summary>
        public static readonly System.Guid ProjectPermission = new System.Guid("bc499a06-9120-40ff-a14b-30aa5a199554");
        /// <summary>“Report Catalog” permission type ID.</summary>
        public static readonly System.Guid ReportCatalogPermission = new System.Guid("d0ebf788-393a-4c4d-997f-99b022538488");
        /// <summary>“Repository” permission type ID.</summary>
        public static readonly System.Guid RepositoryPermission = new System.Guid("c48801c7-21a2-4ed5-9cd5-c3dd7bf0cf1f");
        /// <summary>“Unknown” permission type ID.</summary>
        public static readonly System.Guid Unknown = new System.Guid("f6d539c1-986d-4231-8ea1-8d31cb6f8e8c");
        /// <summary>“Visual Framework” permission type ID.</summary>
        public static readonly System.Guid VisualFrameworkPermission = new System.Guid("f03c8294-e44a-47e1-9866-4710cdd8e61c");
    }

    /// <summary>
    /// Identification of permission/access rights.
    /// </summary>
    public class PermissionID   
    {
        /// <summary>
        /// The nested classes group permission IDs by permission type and are not meant to be
        /// instantiated.
        /// </summary>
        private PermissionID() { }

        /// <summary>
        /// Alea permissions.
        /// </summary>
        /// <remarks>All in all these permissions equal the X-Admin permissions.</remarks>
        public class AleaPermission
        {
            private AleaPermission() { }
        
            /// <summary>
            /// “Administer Alea”.
            /// </summary>
            public static readonly System.Guid AdministerAleaDatabase = new System.Guid("b46ca37e-7ecb-4b40-bca0-c6cea9501674");

            /// <summary>
            /// “Edit dimensions”.
            /// </summary>
            public static readonly System.Guid EditDimensions = new System.Guid("0eae68b6-6f5e-4d80-a25f-51595b5e9c5f");

            /// <summary>
            /// “Edit rules”.
            /// </summary>
            public static readonly System.Guid EditRules = new System.Guid("970f0b54-55f6-4528-b42e-479f6a13e9db");

            /// <summary>
            /// “Import/export”.
            /// </summary>
            public static readonly System.Guid ImportExportValues = new System.Guid("064285c7-c9d0-4b0b-b65d-38ddb14ce363");

            /// <summary>
            /// “Write values”.
            /// </summary>
            public static readonly System.Guid WriteValues = new System.Guid("78180855-c7e4-45e7-b635-495b465c36a4");
        }

        /// <summary>
        /// Application data permissions.
        /// </summary>
        public class ApplicationDataPermission
        {
            private ApplicationDataPermission() { }

            /// <summary>
            /// “Administer Consolidation Rules”.
            /// </summary>
            public static readonly System.Guid AdministerConsolidationRules = new System.Guid("82391026-dd7d-4fcd-bb5b-5f2dcdd6348a");

            /// <summary>
            /// “Parameters Write”.
            /// </summary>
            public static readonly System.Guid ParameterWrite = new System.Guid("adcd82ed-5881-4326-a6da-60db93922476");

            /// <summary>
            /// “Parameters Read”.
            /// </summary>
            public static readonly System.Guid ParametersRead = new System.Guid("ab644bc5-2f38-4bd0-8e5e-fc76a75f7994");
        }

        /// <summary>
        /// Model permissions.
        /// </summary>
        public class ModelPermission
        {
            /// <summary>
            /// No permission IDs are defined for this type.
            /// </summary>
            private ModelPermission() { }
        }

        /// <summary>
        /// Object permissions that apply to all objects.
        /// </summary>
        public class ObjectPermission
        {
            private ObjectPermission() { }

            /// <summary>
            /// “Administer”.
            /// </summary>
            public static readonly System.Guid Administer = new System.Guid("fed7dea5-8731-4f09-bfa0-1802d7dc972a");

            /// <summary>
            /// “Create private ad hoc folder”.
            /// </summary>
            public static readonly System.Guid Createprivateadhocfolder = new System.Guid("b3078e6e-0072-48ad-9def-15e6e95d76e0");

            /// <summary>
            /// “Delete”.
            /// </summary>
            public static readonly System.Guid Delete = new System.Guid("120c19d9-f354-4e3b-b862-03645e0968ec");

            /// <summary>
            /// “Edit”.
            /// </summary>
            public static readonly System.Guid Edit = new System.Guid("73b3221b-c485-4932-8f66-75eddf1376b3");

            /// <summary>
            /// “No access"
            /// </summary>
            public static readonly System.Guid NoRights = new System.Guid("5d5afdfb-a7c0-4367-9a29-6b8fb8ca1510");

            /// <summary>
            /// “View”.
            /// </summary>
            public static readonly System.Guid View = new System.Guid("bd84a239-6246-4dce-bf38-fd846b8293bd");
        }

        /// <summary>
        /// Planning permissions.
        /// </summary>
        public class PlanningPermission
        {
            /// <summary>
            /// No permission IDs are defined for this type.
            /// </summary>
            private PlanningPermission() { }
        }

        /// <summary>
        /// Project permissions.
        /// </summary>
        public class ProjectPermission
        {
            private ProjectPermission() { }

            /// <summary>
            /// “Administer fa*T”.
            /// </summary>
            public static readonly System.Guid AdministerAleaComManager = new System.Guid("f0f37625-15b4-4f53-9e4e-8ea5bce5afc4");
        }

        /// <summary>
        /// Report catalog permissions.
        /// </summary>
        public class ReportCatalogPermission
        {
            private ReportCatalogPermission() { }

            /// <summary>
            /// “Administer schedules”.
            /// </summary>
            public static readonly System.Guid AdministerSchedules = new System.Guid("7beb0a01-3f74-451d-b966-35e8ffb974c1");

            /// <summary>
            /// “Browse folder & reports”.
            /// </summary>
            public static readonly System.Guid BrowseFolderReport = new System.Guid("4c4ba612-b90e-45f2-904b-5a2cd4292019");

            /// <summary>
            /// “Create New folders at root”.
            /// </summary>
            public static readonly System.Guid CreatePublicAdhocFolder = new System.Guid("dac22f4b-bdab-4161-be57-71173ef3c8a2");

            /// <summary>
            /// “Create schedule”.
            /// </summary>
            public static readonly System.Guid CreateSchedule = new System.Guid("74849df0-17b0-477a-9e2f-0b83ec127fc6");

            /// <summary>
            /// “Edit script”.
            /// </summary>
            public static readonly System.Guid EditScript = new System.Guid("71b73652-3f18-4f32-8b52-df08e49d225b");

            /// <summary>
            /// “Use ad hoc”.
            /// </summary>
            public static readonly System.Guid UseAdhoc = new System.Guid("8a6fa59f-bc1d-4ea4-9255-67e15c1e5338");
        }

        /// <summary>
        /// Repository permissions.
        /// </summary>
        public class RepositoryPermission
        {
            private RepositoryPermission() { }

            /// <summary>
            /// “Administer Ti FIGURA Enterprise”.
            /// </summary>
            public static readonly System.Guid AdministerCOS = new System.Guid("f79bfbc2-d0a9-4968-81c1-72779697845e");

            /// <summary>
            /// “Administer single sign on” (administrator only).
            /// </summary>
            public static readonly System.Guid AdministerSSOLink = new System.Guid("9ebb6cdb-2885-4dce-8b88-2540b0989451");

            /// <summary>
            /// “Insert project”.
            /// </summary>
            public static readonly System.Guid InsertProject = new System.Guid("3b9d9bc1-250f-4ce1-a6cc-39397d25b30e");

            /// <summary>
            /// “Total control”.
            /// </summary>
            public static readonly System.Guid TotalControl = new System.Guid("c8e8b35b-f918-4ec0-91d1-c6fd87683b62");

            /// <summary>
            /// “Use Designer” (administrator only).
            /// </summary>
            public static readonly System.Guid UseDesigner = new System.Guid("9246135c-b32f-4a40-b8b3-064440312e99");

            /// <summary>
            /// “Use Studio” (administrator only).
            /// </summary>
            public static readonly System.Guid UseStudio = new System.Guid("3e4693ea-f603-4b5d-a95d-a51fe05022cd");
        }

        /// <summary>
        /// Unknown permissions.
        /// </summary>
        public class Unknown
        {
            /// <summary>
            /// No permission IDs are defined for the unknown type.
            /// </summary>
            private Unknown() { }
        }

        /// <summary>
        /// Visual framework permissions.
        /// </summary>
        public class VisualFrameworkPermission
        {
            /// <summary>
            /// No permission IDs are defined for this type.
            /// </summary>
            private VisualFrameworkPermission() { }
        }
        /// <summary>
        /// Permission ids for SSO.
        /// </summary>
        public class SsoPermission
        {
            /// <summary>
            /// These IDs sit outside the types listed in PermissionTypeID.
            /// </summary>
            private SsoPermission() { }

            /// <summary>
            /// “Administer single sign on” (administrator only).
            /// </summary>
            public static readonly System.Guid AdministerSSO = new System.Guid("62abc862-6b5c-4174-8ede-2ce541a2402e");

            /// <summary>
            /// “Edit password”.
            /// </summary>
            public static readonly System.Guid EditPassword = new System.Guid("c02e701d-4a93-422a-b81e-8bb6a1250b50");

            /// <summary>
            /// “Log on as user”.
            /// </summary>
            public static readonly System.Guid LogOnAs = new System.Guid("9269b6eb-da07-4966-8b2d-dc91aa876693");
        }
    }
}

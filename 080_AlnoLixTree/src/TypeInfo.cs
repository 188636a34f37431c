/*
 * Gives one root access to a set of lookup collections, each built lazily through the root's
 * factory. Every property creates its collection on first read with no parent, passes false as the
 * second factory argument, calls Init with an empty string, and stores the result. Later reads
 * return that stored instance and make no further factory or Init calls. The class holds no other
 * state besides the root.
 */
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>Provides methods and properties for managing Class TypeInfo.</summary>
	public sealed class TypeInfo
	{
		#region Member Variables
		/// <summary>
		/// Each property reads this root's factory; the constructor is the only place it is set.
		/// </summary>
		private Root m_Root;
		/// <summary>
		/// Every one of these 30 fields is null until its property is first read, and afterwards
		/// holds the cached collection.
		/// </summary>
		private ReportingScriptLanguages m_ReportingScriptLanguages;
		private SsoPropertyDataTypes m_SsoPropertyDataTypes;
		private ReportingTypes m_ReportingTypes;
		private SettingAuthenticationLevels m_SettingAuthenticationLevels;
		private VisualFrameworkStatusBarItemTypes m_VisualFrameworkStatusBarItemTypes;
		private AuthorizationObjectTypes m_AuthorizationObjectTypes;
		private SettingDataTypes m_SettingDataTypes;
		private ReportingBookTypes m_ReportingBookTypes;
		private ApplicationAccountPropertys m_ApplicationAccountPropertys;
		private ReportingReportTypes m_ReportingReportTypes;
		private ProjectCacheTypes m_ProjectCacheTypes;
		private PermissionTypes m_PermissionTypes;
		private ReportingScheduleResultTypes m_ReportingScheduleResultTypes;
		private ProjectSharedStringTypes m_ProjectSharedStringTypes;
		private ReportingScheduleDeliveryTypes m_ReportingScheduleDeliveryTypes;
		private ApplicationBookingTypes m_ApplicationBookingTypes;
		private ReportingScheduleFormatTypes m_ReportingScheduleFormatTypes;
		private ReportingBookFolderTypes m_ReportingBookFolderTypes;
		private ModelDimensionTypes m_ModelDimensionTypes;
		private VisualFrameworkToolBarItemTypes m_VisualFrameworkToolBarItemTypes;
		private ProjectListTypes m_ProjectListTypes;
		private SettingTypes m_SettingTypes;
		private MetaDataTypes m_MetaDataTypes;
		private ReportingScriptEvents m_ReportingScriptEvents;
		private ReportingBookReportTypes m_ReportingBookReportTypes;
		private MetaTableTypes m_MetaTableTypes;
		private ReportingFolderTypes m_ReportingFolderTypes;
		private DatabaseAuthenticationTypes m_DatabaseAuthenticationTypes;
		private ModelReplicationItemTypes m_ModelReplicationItemTypes;
		private ProjectMediaTypes m_ProjectMediaTypes;

		#endregion
		#region Constructors and Destructors
		/// <summary>
		/// The constructor is internal, so instances come from inside this assembly, each bound to
		/// one root.
		/// </summary>
		internal TypeInfo(Root root)
		{
			m_Root = root;
		}
		#endregion
		#region Public Properties
		/// <summary>Access property to collection ReportingScriptLanguages.</summary>
		public	ReportingScriptLanguages ReportingScriptLanguages {
			// The null check makes creation and Init happen only once per TypeInfo; the same
			// sequence is repeated in every property below.
			get {
				if(m_ReportingScriptLanguages == null) {
					m_ReportingScriptLanguages = m_Root.Factory.CreateReportingScriptLanguages(null, false);
					// Init runs before the field is returned, so callers never get a collection
					// that has not had Init called.
					m_ReportingScriptLanguages.Init(string.Empty);
				}
				return m_ReportingScriptLanguages;
			}
		}
		/// <summary>Access property to collection SsoPropertyDataTypes.</summary>
		public	SsoPropertyDataTypes SsoPropertyDataTypes {
			get {
				if(m_SsoPropertyDataTypes == null) {
					// The parent argument is null, so this collection is not tied to any data
					// object.
					m_SsoPropertyDataTypes = m_Root.Factory.CreateSsoPropertyDataTypes(null, false);
					m_SsoPropertyDataTypes.Init(string.Empty);
				}
				return m_SsoPropertyDataTypes;
			}
		}
		/// <summary>Access property to collection ReportingTypes.</summary>
		public	ReportingTypes ReportingTypes {
			get {
				if(m_ReportingTypes == null) {
					// Built by the factory and then given Init, as with the collection above.
					m_ReportingTypes = m_Root.Factory.CreateReportingTypes(null, false);
					m_ReportingTypes.Init(string.Empty);
				}
				return m_ReportingTypes;
			}
		}
		/// <summary>Access property to collection SettingAuthenticationLevels.</summary>
		public	SettingAuthenticationLevels SettingAuthenticationLevels {
			get {
				if(m_SettingAuthenticationLevels == null) {
					m_SettingAuthenticationLevels = m_Root.Factory.CreateSettingAuthenticationLevels(null, false);
					m_SettingAuthenticationLevels.Init(string.Empty);
				}
				return m_SettingAuthenticationLevels;
			}
		}
		/// <summary>Access property to collection VisualFrameworkStatusBarItemTypes.</summary>
		public	VisualFrameworkStatusBarItemTypes VisualFrameworkStatusBarItemTypes {
			get {
				if(m_VisualFrameworkStatusBarItemTypes == null) {
					m_VisualFrameworkStatusBarItemTypes = m_Root.Factory.CreateVisualFrameworkStatusBarItemTypes(null, false);
					m_VisualFrameworkStatusBarItemTypes.Init(string.Empty);
				}
				return m_VisualFrameworkStatusBarItemTypes;
			}
		}
		/// <summary>Access property to collection AuthorizationObjectTypes.</summary>
		public	AuthorizationObjectTypes AuthorizationObjectTypes {
			get {
				if(m_AuthorizationObjectTypes == null) {
					// Repeated reads return the same instance, so changes made to this collection
					// are seen by every later caller on this TypeInfo.
					m_AuthorizationObjectTypes = m_Root.Factory.CreateAuthorizationObjectTypes(null, false);
					m_AuthorizationObjectTypes.Init(string.Empty);
				}
				return m_AuthorizationObjectTypes;
			}
		}
		/// <summary>Access property to collection SettingDataTypes.</summary>
		public	SettingDataTypes SettingDataTypes {
			get {
				if(m_SettingDataTypes == null) {
					m_SettingDataTypes = m_Root.Factory.CreateSettingDataTypes(null, false);
					m_SettingDataTypes.Init(string.Empty);
				}
				return m_SettingDataTypes;
			}
		}
		/// <summary>Access property to collection ReportingBookTypes.</summary>
		public	ReportingBookTypes ReportingBookTypes {
			get {
				if(m_ReportingBookTypes == null) {
					m_ReportingBookTypes = m_Root.Factory.CreateReportingBookTypes(null, false);
					m_ReportingBookTypes.Init(string.Empty);
				}
				return m_ReportingBookTypes;
			}
		}
		/// <summary>Access property to collection ApplicationAccountPropertys.</summary>
		public	ApplicationAccountPropertys ApplicationAccountPropertys {
			get {
				if(m_ApplicationAccountPropertys == null) {
					m_ApplicationAccountPropertys = m_Root.Factory.CreateApplicationAccountPropertys(null, false);
					m_ApplicationAccountPropertys.Init(string.Empty);
				}
				return m_ApplicationAccountPropertys;
			}
		}
		/// <summary>Access property to collection ReportingReportTypes.</summary>
		public	ReportingReportTypes ReportingReportTypes {
			get {
				if(m_ReportingReportTypes == null) {
					m_ReportingReportTypes = m_Root.Factory.CreateReportingReportTypes(null, false);
					m_ReportingReportTypes.Init(string.Empty);
				}
				return m_ReportingReportTypes;
			}
		}
		/// <summary>Access property to collection ProjectCacheTypes.</summary>
		public	ProjectCacheTypes ProjectCacheTypes {
			get {
				if(m_ProjectCacheTypes == null) {
					m_ProjectCacheTypes = m_Root.Factory.CreateProjectCacheTypes(null, false);
					m_ProjectCacheTypes.Init(string.Empty);
				}
				return m_ProjectCacheTypes;
			}
		}
		/// <summary>Access property to collection PermissionTypes.</summary>
		public	PermissionTypes PermissionTypes {
			get {
				if(m_PermissionTypes == null) {
					// Created lazily, so reading any other property does not load this collection.
					m_PermissionTypes = m_Root.Factory.CreatePermissionTypes(null, false);
					m_PermissionTypes.Init(string.Empty);
				}
				return m_PermissionTypes;
			}
		}
		/// <summary>Access property to collection ReportingScheduleResultTypes.</summary>
		public	ReportingScheduleResultTypes ReportingScheduleResultTypes {
			get {
				if(m_ReportingScheduleResultTypes == null) {
					m_ReportingScheduleResultTypes = m_Root.Factory.CreateReportingScheduleResultTypes(null, false);
					m_ReportingScheduleResultTypes.Init(string.Empty);
				}
				return m_ReportingScheduleResultTypes;
			}
		}
		/// <summary>Access property to collection ProjectSharedStringTypes.</summary>
		public	ProjectSharedStringTypes ProjectSharedStringTypes {
			get {
				if(m_ProjectSharedStringTypes == null) {
					m_ProjectSharedStringTypes = m_Root.Factory.CreateProjectSharedStringTypes(null, false);
					m_ProjectSharedStringTypes.Init(string.Empty);
				}
				return m_ProjectSharedStringTypes;
			}
		}
		/// <summary>Access property to collection ReportingScheduleDeliveryTypes.</summary>
		public	ReportingScheduleDeliveryTypes ReportingScheduleDeliveryTypes {
			get {
				if(m_ReportingScheduleDeliveryTypes == null) {
					m_ReportingScheduleDeliveryTypes = m_Root.Factory.CreateReportingScheduleDeliveryTypes(null, false);
					m_ReportingScheduleDeliveryTypes.Init(string.Empty);
				}
				return m_ReportingScheduleDeliveryTypes;
			}
		}
		/// <summary>Access property to collection ApplicationBookingTypes.</summary>
		public	ApplicationBookingTypes ApplicationBookingTypes {
			get {
				if(m_ApplicationBookingTypes == null) {
					m_ApplicationBookingTypes = m_Root.Factory.CreateApplicationBookingTypes(null, false);
					m_ApplicationBookingTypes.Init(string.Empty);
				}
				return m_ApplicationBookingTypes;
			}
		}
		/// <summary>Access property to collection ReportingScheduleFormatTypes.</summary>
		public	ReportingScheduleFormatTypes ReportingScheduleFormatTypes {
			get {
				if(m_ReportingScheduleFormatTypes == null) {
					m_ReportingScheduleFormatTypes = m_Root.Factory.CreateReportingScheduleFormatTypes(null, false);
					m_ReportingScheduleFormatTypes.Init(string.Empty);
				}
				return m_ReportingScheduleFormatTypes;
			}
		}
		/// <summary>Access property to collection ReportingBookFolderTypes.</summary>
		public	ReportingBookFolderTypes ReportingBookFolderTypes {
			get {
				if(m_ReportingBookFolderTypes == null) {
					m_ReportingBookFolderTypes = m_Root.Factory.CreateReportingBookFolderTypes(null, false);
					m_ReportingBookFolderTypes.Init(string.Empty);
				}
				return m_ReportingBookFolderTypes;
			}
		}
		/// <summary>Access property to collection ModelDimensionTypes.</summary>
		public	ModelDimensionTypes ModelDimensionTypes {
			get {
				if(m_ModelDimensionTypes == null) {
					// Only the first read pays the cost of the factory call and Init.
					m_ModelDimensionTypes = m_Root.Factory.CreateModelDimensionTypes(null, false);
					m_ModelDimensionTypes.Init(string.Empty);
				}
				return m_ModelDimensionTypes;
			}
		}
		/// <summary>Access property to collection VisualFrameworkToolBarItemTypes.</summary>
		public	VisualFrameworkToolBarItemTypes VisualFrameworkToolBarItemTypes {
			get {
				if(m_VisualFrameworkToolBarItemTypes == null) {
					m_VisualFrameworkToolBarItemTypes = m_Root.Factory.CreateVisualFrameworkToolBarItemTypes(null, false);
					m_VisualFrameworkToolBarItemTypes.Init(string.Empty);
				}
				return m_VisualFrameworkToolBarItemTypes;
			}
		}
		/// <summary>Access property to collection ProjectListTypes.</summary>
		public	ProjectListTypes ProjectListTypes {
			get {
				if(m_ProjectListTypes == null) {
					m_ProjectListTypes = m_Root.Factory.CreateProjectListTypes(null, false);
					m_ProjectListTypes.Init(string.Empty);
				}
				return m_ProjectListTypes;
			}
		}
		/// <summary>Access property to collection SettingTypes.</summary>
		public	SettingTypes SettingTypes {
			get {
				if(m_SettingTypes == null) {
					m_SettingTypes = m_Root.Factory.CreateSettingTypes(null, false);
					m_SettingTypes.Init(string.Empty);
				}
				return m_SettingTypes;
			}
		}
		/// <summary>Access property to collection MetaDataTypes.</summary>
		public	MetaDataTypes MetaDataTypes {
			get {
				if(m_MetaDataTypes == null) {
					m_MetaDataTypes = m_Root.Factory.CreateMetaDataTypes(null, false);
					m_MetaDataTypes.Init(string.Empty);
				}
				return m_MetaDataTypes;
			}
		}
		/// <summary>Access property to collection ReportingScriptEvents.</summary>
		public	ReportingScriptEvents ReportingScriptEvents {
			get {
				if(m_ReportingScriptEvents == null) {
					m_ReportingScriptEvents = m_Root.Factory.CreateReportingScriptEvents(null, false);
					m_ReportingScriptEvents.Init(string.Empty);
				}
				return m_ReportingScriptEvents;
			}
		}
		/// <summary>Access property to collection ReportingBookReportTypes.</summary>
		public	ReportingBookReportTypes ReportingBookReportTypes {
			get {
				if(m_ReportingBookReportTypes == null) {
					m_ReportingBookReportTypes = m_Root.Factory.CreateReportingBookReportTypes(null, false);
					m_ReportingBookReportTypes.Init(string.Empty);
				}
				return m_ReportingBookReportTypes;
			}
		}
		/// <summary>Access property to collection MetaTableTypes.</summary>
		public	MetaTableTypes MetaTableTypes {
			get {
				if(m_MetaTableTypes == null) {
					m_MetaTableTypes = m_Root.Factory.CreateMetaTableTypes(null, false);
					m_MetaTableTypes.Init(string.Empty);
				}
				return m_MetaTableTypes;
			}
		}
		/// <summary>Access property to collection ReportingFolderTypes.</summary>
		public	ReportingFolderTypes ReportingFolderTypes {
			get {
				if(m_ReportingFolderTypes == null) {
					m_ReportingFolderTypes = m_Root.Factory.CreateReportingFolderTypes(null, false);
					m_ReportingFolderTypes.Init(string.Empty);
				}
				return m_ReportingFolderTypes;
			}
		}
		/// <summary>Access property to collection DatabaseAuthenticationTypes.</summary>
		public	DatabaseAuthenticationTypes DatabaseAuthenticationTypes {
			get {
				if(m_DatabaseAuthenticationTypes == null) {
					// Stored in its own field, separate from the other cached collections.
					m_DatabaseAuthenticationTypes = m_Root.Factory.CreateDatabaseAuthenticationTypes(null, false);
					m_DatabaseAuthenticationTypes.Init(string.Empty);
				}
				return m_DatabaseAuthenticationTypes;
			}
		}
		/// <summary>Access property to collection ModelReplicationItemTypes.</summary>
		public	ModelReplicationItemTypes ModelReplicationItemTypes {
			get {
				if(m_ModelReplicationItemTypes == null) {
					m_ModelReplicationItemTypes = m_Root.Factory.CreateModelReplicationItemTypes(null, false);
					m_ModelReplicationItemTypes.Init(string.Empty);
				}
				return m_ModelReplicationItemTypes;
			}
		}
		/// <summary>Access property to collection ProjectMediaTypes.</summary>
		public	ProjectMediaTypes ProjectMediaTypes {
			get {
				if(m_ProjectMediaTypes == null) {
					// Last of the lazily created collections; it follows the same create, Init and
					// cache steps.
					m_ProjectMediaTypes = m_Root.Factory.CreateProjectMediaTypes(null, false);
					m_ProjectMediaTypes.Init(string.Empty);
				}
				return m_ProjectMediaTypes;
			}
		}

		#endregion
	}
}

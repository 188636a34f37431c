using System.Security.Cryptography;
using System.Text;
using System.Reflection;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Resources;
using LansaRio.Security.Common;
using LansaRio.Security.Common.PlugIn;

namespace LansaRio.Security.PlugIns.VisionAgora
{
    public class VisionAgoraUserProvider : BaseUserProvider
    {
        public const string AGORA_PROFILE_ID = "2B7A772C-9F21-4228-8D17-B8E7EEB6F70C";
		public const string AGORA_REMOTEGROUP_ID = "4420A992-9F1A-4874-B7A1-FBFEEDE5F64A";
		
		public static SecurityId AGORA_PROFILE_GUID; 
		public static SecurityId AGORA_REMOTEGROUP_GUID; 

		public ISecurityService _service;
		private ResourceManager 	_langRes;

		static VisionAgoraUserProvider ()
		{
			// Both ids are parsed once when the type is first used, so the string constants and
			// the SecurityId fields always describe the same groups.
			AGORA_PROFILE_GUID = new SecurityId(AGORA_PROFILE_ID);
			AGORA_REMOTEGROUP_GUID = new SecurityId(AGORA_REMOTEGROUP_ID);
		}
		
		public VisionAgoraUserProvider ()
			:base ()
		{
			// The provider is registered before the Vision group and settings exist, so any code
			// reached from Register cannot rely on them or on _langRes yet.
			UserProviders.Instance.Register (this);

			//Initialise
			UserPropertyTemplate	usernameTemplate = VisionAgoraUserIdentity.AgoraUsernameTemplate;
			GroupPropertyTemplate userIdTemplate = VisionAgoraGroupIdentity.AgoraUserIdTemplate;
			PropertyTemplate serverIdTemplate = VisionAgoraGlobalSettings.ServerIDTemplate;
			PropertyTemplate authenticatedTemplate = VisionAgoraGlobalSettings.AuthenticatedTemplate;

			// The group takes its id from AGORA_PROFILE_GUID, which GetGroupSettingsCategories
			// compares against, so changing the id here detaches the group from its settings page.
			UserGroup	group = new UserGroup(AGORA_PROFILE_GUID);
			group.Name = "Vision Users";
			group.Description = "Vision Users";
			// CanParent is false, so the Vision group is not offered as a parent of other groups.
			group.CanParent = false;

			GlobalUserGroups.Instance.AddUserGroup (group);

			//Initialise the global settings singleton
			VisionAgoraGlobalSettings settings = VisionAgoraGlobalSettings.Instance;

			//Load the language resource strings
			_langRes = new ResourceManager("LansaRio.Security.PlugIns.VisionAgora.Messages", Assembly.GetExecutingAssembly());
			
		}

		public override void AddAuthenticators (AuthenticationContext context, Authenticator.AuthenticatorType type)
		{
		}

		/// <summary>
		/// Add the authentication providers specific to this user provider
		/// </summary>
		/// <param name="context">The context to be authenticated</param>
		/// <remarks>None used with Agora</remarks>
		public override void AddAuthenticators (AuthenticationContext context)
		{
		}


		public override void AddExtensionFunctions (ExtensionFunctions funcs)
		{
		}

		/// <summary>
		/// Add the user provider specific group identities
		/// </summary>
		/// <param name="group">The group to be resolved</param>
		/// <remarks>None used with Agora</remarks>
		public override void AddGroupIdentities (UserGroup group)
		{
		}

		public override void AddIdentities (User user)
		{
			// Each call adds a new identity built from the user, so calling it twice for one user
			// adds two.
			VisionAgoraUserIdentity	identity = new VisionAgoraUserIdentity(user);
			user.Add (identity);
		}

		/// <summary>
		/// The stage 2 implementation of a two phase transaction for group update.
		/// </summary>
		/// <param name="context">The context for this update</param>
		/// <remarks>Nothing happens Agora-wide during a group change</remarks>
		public override void CommitGroupChanged (UpdateTransactionContext context)
		{
		}

        /// <summary>
        /// The stage 2 implementation of a two phase transaction for user update.
        /// </summary>
        /// <param name="context">The context for this update</param>
        /// <remarks>Nothing happens Agora-wide during a user change</remarks>
        public override void CommitUserChanged(UpdateTransactionContext context)
        {
        }

        /// <summary>
		/// Create the user provider specific user interface elements
		/// </summary>
		/// <param name="securityService">The security service to host it</param>
		/// <remarks>None used with Agora</remarks>
        public override IUserProviderMenu[] CreateUIElements(ISecurityService securityService)
        {
            // No menu elements are offered; callers receive null rather than an empty array.
            return null;
		}

		/// <summary>
		/// Get the group user interface settings categories
		/// </summary>
		/// <param name="group">The group to manage</param>
		/// <remarks>Used with Agora</remarks>
		public override IGroupSettingsCategory[] GetGroupSettingsCategories (UserGroup group)
		{
			List<IGroupSettingsCategory>	categories = new List<IGroupSettingsCategory>();

			// Only the fixed Vision group gets the Vision settings page; every other group gets an
			// empty array, never null.
			if (group.Id == AGORA_PROFILE_GUID)
			{
				VisionAgoraGroupSettingsCategory cat = new VisionAgoraGroupSettingsCategory();
				categories.Add (cat);
			}

			return categories.ToArray();
		}

		/// <summary>
		/// Get the user interface settings categories
		/// </summary>
		/// <param name="user">The user to manage</param>
		/// <remarks>Used with Agora</remarks>
		public override IUserSettingsCategory[] GetUserSettingsCategories (User user)
		{
			// Every user gets the Vision settings page, whatever groups the user belongs to.
			VisionAgoraUserSettingsCategory	cat = new VisionAgoraUserSettingsCategory();

			return new IUserSettingsCategory[] {cat};
		}


		public override void Initialize (ISecurityService service)
		{
			_service = service;
			// The handler stays attached for the life of the service, and a second Initialize call
			// attaches another one.
			_service.Closed+=new ServiceClosedDelegate(_service_Closed);
		}

		private void _service_Closed()
		{
		}


		/// <summary>
		/// When this group is activated in the main user interface, and has a corresponding menu button,
		/// the user provider can take any necessary action in preparation for display.  For example,
		/// initialise any user interface elements or load it with data
		/// </summary>
		/// <param name="service">the service being changed in</param>
		/// <param name="group">The group being loaded</param>
		/// <param name="context">The context for this load</param>
		/// <remarks>Nothing happens Agora-wide during a group change</remarks>
		public override void OnGroupChanged (ISecurityService service, UserGroup group, UpdateTransactionContext context)
		{
		}

		/// <summary>
		/// When the group is about to be persisted, for example when clicking the Save button for a named group,
		/// the user provider gives a chance to each element to update itself these elements are
		/// managed within the ExtensibleGroup class.  They are saved as an extension to the group in XML
		/// within the clearance xml document.
		/// </summary>
		/// <param name="service">the service being changed in</param>
		/// <param name="group">The group being saved</param>
		/// <remarks>Nothing happens Agora-wide during a group change</remarks>
		public override bool OnGroupChanging (ISecurityService service, UserGroup group)
		{
			// Returning true lets the save go ahead; no Vision-specific check can stop it.
			return true;
		}

		/// <summary>
		/// When this user is activated in the main user interface, and has a corresponding menu button,
		/// the user provider can take any necessary action in preparation for display.  For example,
		/// initialise any user interface elements or load it with data
		/// </summary>
		/// <param name="service">the service being changed in</param>
		/// <param name="user">The user being loaded</param>
		/// <param name="context">The context for this load</param>
		/// <remarks>Nothing happens Agora-wide during a user change</remarks>
        public override void OnUserChanged(ISecurityService service, User user, UpdateTransactionContext context)
        {
        }

        /// <summary>
        /// When the user is about to be persisted, for example when clicking the Save button for a named user,
        /// the user provider gives a chance to each element to update itself these elements are
        /// managed within the ExtensibleUser class.  They are saved as an extension to the user in XML
        /// within the clearance xml document.
        /// </summary>
        /// <param name="service">the service being changed in</param>
        /// <param name="user">The user being saved</param>
        /// <remarks>Nothing happens Agora-wide during a user change</remarks>
        public override bool OnUserChanging(ISecurityService service, User user)
        {
            // Returning true lets the user save go ahead; no Vision-specific check can stop it.
            return true;
        }

        public override string ProviderResPrefix
		{
			get
			{
				// Prefix that marks resource ids as belonging to this provider.
				return "Vision";
			}
		}


		public override string ResolveDisplayValue (User user, string propId, string value)
		{
			// No values are translated for display; null is returned for every property.
			return null;
		}

		public override string ResolveLocalisedResource(string id)
		{
			// _langRes is normally set in the constructor; this covers a call that arrives while
			// it is still null, building the same manager over the same Messages base name.
			if (_langRes == null)
			{
				_langRes = new ResourceManager("LansaRio.Security.PlugIns.VisionAgora.Messages", Assembly.GetExecutingAssembly());
			}
			// GetString looks the id up for the current UI culture and falls back to the neutral
			// resources; an id that is not present yields null.
			return _langRes.GetString (id);
		}

		/// <summary>
		/// The stage 2 implementation of a two phase transaction for group update.
		/// 
		/// This method reverses situations where any change has been successfully complete, for example
		/// where a Delta has been sent to a PLC that is not the last element of the group being updated
		/// and has returned an error.
		/// </summary>
		/// <param name="context">The context for this update</param>
		/// <remarks>Nothing happens Agora-wide during a group change</remarks>
		public override void RollbackGroupChanged (UpdateTransactionContext context)
		{
		}

        /// <summary>
        /// The stage 2 implementation of a two phase transaction for user update.
        /// 
        /// This method reverses situations where any change has been successfully complete, for example
        /// where a Delta has been sent to a PLC that is not the last element of the user being updated
        /// and has returned an error.
        /// </summary>
        /// <param name="context">The context for this update</param>
        /// <remarks>Nothing happens Agora-wide during a user change</remarks>
        public override void RollbackUserChanged(UpdateTransactionContext context)
        {
        }

    }
}

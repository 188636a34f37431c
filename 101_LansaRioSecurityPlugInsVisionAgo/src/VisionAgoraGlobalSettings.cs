/*
 * Keeps two plugin-wide settings, a server ID and an authentication flag, as properties of a
 * GlobalPropertyContainer identified by a fixed SecurityId. One shared instance is created during
 * type initialization and reached through Instance. ServerID and Authenticated only read or write
 * the Value of their Property. ucUserEdit loads the flag by the PROP_AGORA_AUTH key through the
 * security service's global properties and stores "YES" there after a correct system password, so
 * later panels skip the prompt.
 */
using System;
using System.Windows.Forms;
using LansaRio.Security.Common;

namespace LansaRio.Security.PlugIns.VisionAgora
{
    public class VisionAgoraGlobalSettings : GlobalPropertyContainer
    {
        public static readonly SecurityId ID = new SecurityId("01BC9C13-AEC8-462b-A498-E582FC44C824");

        public const string PROP_AGORA_SERVER_ID = "vision.serverID";
        public static PropertyTemplate ServerIDTemplate = new GlobalPropertyTemplate(PROP_AGORA_SERVER_ID);

        public const string PROP_AGORA_AUTH = "vision.authenticated";
        /// <summary>
        /// Assigned in the instance constructor, not here, so it stays null until the first
        /// instance, normally _instance, has been constructed.
        /// </summary>
        public static PropertyTemplate AuthenticatedTemplate;

        /// <summary>
        /// Static field initializers run in textual order, so ID and ServerIDTemplate already exist
        /// when this instance is built. The static constructor body that sets
        /// ServerIDTemplate.DetailLevel runs only afterwards.
        /// </summary>
        static private VisionAgoraGlobalSettings _instance = new VisionAgoraGlobalSettings();

        private Property _propServerID;
        private Property _propAuth;
        
        static VisionAgoraGlobalSettings()
        {
            ServerIDTemplate.DetailLevel = DetailLevel.Advanced;
        }

        public VisionAgoraGlobalSettings()
            : base(VisionAgoraGlobalSettings.ID)
        {
            PropertyMetaData readMeta = new PropertyMetaData();
            byte[] salt = new byte[] { 0x00, 0x00, 0x00, 0x00 };
            System.Text.UTF8Encoding utf8 = new System.Text.UTF8Encoding();
            readMeta.ReadPasswordHash = Hasher.Hash(salt, utf8.GetBytes("<property-read-password>"));
            //
            AuthenticatedTemplate = new GlobalPropertyTemplate(PROP_AGORA_AUTH);
            AuthenticatedTemplate.DetailLevel = DetailLevel.Developer;
            //
            this._propServerID = new Property(this, ServerIDTemplate);
            this._propAuth = new Property(this, AuthenticatedTemplate);
        }

        public static VisionAgoraGlobalSettings Instance { get { return VisionAgoraGlobalSettings._instance; } }

        /// <summary>
        /// the ID of our server
        /// </summary>
        public String ServerID
        {
            get
            {
                return this._propServerID.Value;
            }
            set
            {
                this._propServerID.Value = value;
            }
        }

        /// <summary>
        /// verify system password
        /// </summary>
        public String Authenticated
        {
            get
            {
                return this._propAuth.Value;
            }
            set
            {
                this._propAuth.Value = value;
            }
        }
    }
}

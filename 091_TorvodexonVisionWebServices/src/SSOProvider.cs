/*
 * Pairs an identifier with a description for a single sign-on provider, with a parameterless
 * constructor for empty instances. The constants are fixed identifier strings, some written in
 * upper case and some in lower case.
 */
namespace Torvodex.onVision.WebServices
{
    public class SSOProvider
    {
        public SSOProvider()
        {
        }

        public SSOProvider(string id, string description)
        {
            this.Id = id;
            this.Description = description;
        }

        public string Id { get; set; }
        public string Description { get; set; }

        public const string WINDOWS_PROVIDER_GUID = "7F59033D-A4BD-4D98-9493-0886580FFE3D";
        public const string DORVEREN_PROVIDER_GUID = "0BAB2C5B-5054-4686-8B80-84474B7B76E5";
        public const string DECISIONWARE_PROVIDER_GUID = "00000000-0000-0000-0000-000000000000";
        public const string BPA_PROVIDER_GUID = "4e2cdc96-3bd0-4825-adc1-98995d2e95e3";
        public const string DORVEREN_FEDERATION_SERVICES = "43A11889-6723-4AFB-A448-CF65668D98DA";
    }
}

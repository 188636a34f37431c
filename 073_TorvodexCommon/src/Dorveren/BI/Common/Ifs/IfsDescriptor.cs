namespace Dorveren.BI.Common.Ifs
{
	/// <summary>
	/// Where the identity federation services of a repository are reached and how they are secured.
	/// </summary>
	public class IfsDescriptor
	{
		public bool SamlSecurity { get; set; }
		public bool UseSsl { get; set; }
		public string TokenIssuerUrl { get; set; }
		public string AttributeServiceUrl { get; set; }
		public string ProvisioningServiceUrl { get; set; }
	}
}

using System.ServiceModel;
using System.ServiceModel.Channels;

namespace Dorveren.BI.Common.Ifs
{
	// WCF clients of the identity federation services. Their operations are not called in this
	// program; the contracts are named after the service endpoints.

	[ServiceContract(Name = "ConfigurationService")]
	public interface IConfigurationService
	{
	}

	[ServiceContract(Name = "AttributeService")]
	public interface IAttributeService
	{
	}

	[ServiceContract(Name = "ProvisioningService")]
	public interface IProvisioningService
	{
	}

	public class ConfigurationService : ClientBase<IConfigurationService>
	{
		public ConfigurationService(Binding binding, EndpointAddress remoteAddress)
			: base(binding, remoteAddress)
		{
		}
	}

	public class AttributeService : ClientBase<IAttributeService>
	{
		public AttributeService(Binding binding, EndpointAddress remoteAddress)
			: base(binding, remoteAddress)
		{
		}
	}

	public class ProvisioningService : ClientBase<IProvisioningService>
	{
		public ProvisioningService(Binding binding, EndpointAddress remoteAddress)
			: base(binding, remoteAddress)
		{
		}
	}
}

using System;
using System.Collections;
using System.Collections.Generic;

namespace AlnoLix.Tools.SSO
{
	/// <summary>
	/// How the user of a ticket signed on.
	/// </summary>
	public enum AuthenticationTypeEnum
	{
		UserPassword,
		CustomUser,
		CustomGroups,
		CustomUserAndGroups
	}

	public enum AuthorizationObjectTypeEnum
	{
		ManualUser,
		ManualGroup,
		WindowsUser,
		WindowsGroup
	}

	/// <summary>
	/// A group of a sign-on provider that the user of a ticket belongs to.
	/// </summary>
	[Serializable]
	public class CustomGroup
	{
		public CustomGroup(string name, string identifier)
		{
			Name = name;
			Identifier = identifier;
		}

		public string Name { get; private set; }
		public string Identifier { get; private set; }
	}

	[Serializable]
	public class CustomGroups : IEnumerable<CustomGroup>
	{
		private readonly List<CustomGroup> _groups = new List<CustomGroup>();

		public int Count { get { return _groups.Count; } }

		public CustomGroup this[int index] { get { return _groups[index]; } }

		public void Add(CustomGroup group)
		{
			_groups.Add(group);
		}

		public IEnumerator<CustomGroup> GetEnumerator()
		{
			return _groups.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}
	}
}

namespace Dorveren.BI.Repository.SsoApi
{
	using AlnoLix.Tools.Configuration;

	public enum SsoMemberType
	{
		User,
		Group
	}

	/// <summary>
	/// A user or group of a sign-on provider.
	/// </summary>
	[Serializable]
	public abstract class SsoMember
	{
		protected SsoMember(Guid providerType, string name, string description, string identifier)
		{
			ProviderType = providerType;
			Name = name;
			Description = description;
			Identifier = identifier;
		}

		public Guid ProviderType { get; private set; }
		public string Name { get; private set; }
		public string Description { get; private set; }
		public string Identifier { get; private set; }
		public abstract SsoMemberType MemberType { get; }

		public override string ToString()
		{
			return Name;
		}
	}

	[Serializable]
	public class SsoUser : SsoMember
	{
		public SsoUser(Guid providerType, string name, string description, string identifier)
			: base(providerType, name, description, identifier)
		{
		}

		public override SsoMemberType MemberType { get { return SsoMemberType.User; } }
	}

	[Serializable]
	public class SsoGroup : SsoMember
	{
		public SsoGroup(Guid providerType, string name, string description, string identifier)
			: base(providerType, name, description, identifier)
		{
		}

		public override SsoMemberType MemberType { get { return SsoMemberType.Group; } }
	}

	[Serializable]
	public class SsoProviderException : Exception
	{
		public SsoProviderException(string message)
			: base(message)
		{
		}

		public SsoProviderException(string message, params object[] args)
			: base(args == null || args.Length == 0 ? message : string.Format(message, args))
		{
		}

		public SsoProviderException(Exception innerException, string message, params object[] args)
			: base(args == null || args.Length == 0 ? message : string.Format(message, args), innerException)
		{
		}

		protected SsoProviderException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
			: base(info, context)
		{
		}
	}

	/// <summary>
	/// Lists the sign-on providers of a repository for registrations written before they were
	/// stored with the registration. Only the built-in user/password provider (Guid.Empty) is
	/// known without a connection to the repository database.
	/// </summary>
	public class SsoEnumerator
	{
		public IEnumerable<Guid> GetProviders(IRepositoryRegistration registration)
		{
			return new[] { Guid.Empty };
		}
	}
}

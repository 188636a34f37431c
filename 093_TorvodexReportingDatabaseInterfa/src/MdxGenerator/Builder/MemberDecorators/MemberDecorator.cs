/*
 * Holds the shared base of member decorators, which keeps the wrapped member, and the factory that
 * creates the decorators common to all providers.
 */
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.MemberDecorators.MemberProperties.Common;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.MemberDecorators
{
	/// <summary>Base of the decorators: the member that is written through the decorator.</summary>
	internal abstract class MemberDecorator : IMemberDecorator
	{
		protected IMember _member;

		public void SetMember(IMember member)
		{
			_member = member;
		}

		public abstract IMemberDecorator Clone();
		public abstract void GenerateMDX(MdxCommand command);
		public abstract string GetAsString();
	}

	/// <summary>Decorators every provider understands.</summary>
	internal class MemberDecoratorFactoryCommon
	{
		/// <summary>
		/// These methods are virtual, so a provider-specific subclass can return its own
		/// decorators.
		/// </summary>
		public virtual IMemberDecorator CreateSelf()
		{
			return new MemberDecoratorSelf();
		}

		public virtual IMemberDecorator CreateDefaultMember()
		{
			return new MemberDecoratorDefaultMember();
		}
	}
}

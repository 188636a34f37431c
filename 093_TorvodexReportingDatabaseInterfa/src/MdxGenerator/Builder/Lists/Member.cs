/*
 * A member reference that renders as its stored name, unchanged, both in MDX and as a string. The
 * private MemberVolatile subclass adds a write-only name setter so one instance can be renamed in
 * place during volatile enumeration.
 */
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Lists
{
	/// <summary>
	/// Pojedynczy element ponadczasowej listy referencji do pojednczych składowych.
	/// </summary>
	internal class Member : IMember, IResult
	{
		/// <summary>
		/// Private, so a renamable member is only obtainable through CreateVolatileMember and is
		/// seen outside just as IMemberVolatile.
		/// </summary>
		private class MemberVolatile : Member , IMemberVolatile
		{
			#region IMemberVolatile Members
			public string MemberName
			{
				set
				{
					item = value;
				}
			}
			#endregion
		}

		#region Constructors
		internal Member()
			: this(string.Empty)
		{
		}

		internal Member(string item)
		{
			this.item = item;
		}
		#endregion

		#region IMember Members
		public void GenerateMDX(MdxCommand command)
		{
			command.Append(item);
		}
		public string GetAsString()
		{
			return item;
		}
		#endregion

		internal static IMemberVolatile CreateVolatileMember()
		{
			return new MemberVolatile();
		}

		#region Protected Fields
		protected string item;
		#endregion
	}
}

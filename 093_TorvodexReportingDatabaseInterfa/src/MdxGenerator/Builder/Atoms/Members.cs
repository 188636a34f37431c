/*
 * Turns a sequence of member names into IMember objects and MDX text by replaying one stored
 * string enumerator. Both enumerations call Reset first, so the enumerator handed in must support
 * Reset, and because they share it only one enumeration may be in progress at a time.
 */
using System.Collections;
using System.Collections.Generic;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Atoms
{
	/// <summary>
	/// Ponadczasowa lista referencji do składowych.
	/// </summary>
	internal class Members : IMembers
	{
		#region Constructors
		internal Members()
		{
			_membersEnumerator = null;
		}

		internal Members(IEnumerator<string> membersEnumerator)
		{
			_membersEnumerator = membersEnumerator;
		}

		internal Members(IList<string> items)
		{
			// Takes the list's enumerator once; the list is then read again through it after every
			// Reset.
			_membersEnumerator = items.GetEnumerator();
		}
		#endregion

		#region IResult Members
		public void GenerateMDX(MdxCommand command)
		{
			SeparatedListResultHelper.GenerateSeparatedList(command, GetVolatileMemberEnumerator());
		}
		#endregion

		#region IMembers Members
		public IEnumerator<IMember> GetVolatileMemberEnumerator()
		{
			_membersEnumerator.Reset();
			// A single mutable member is renamed on every step, so every yielded item is the same
			// object holding only the current name; use it before advancing.
			IMemberVolatile member = Builder.Lists.Member.CreateVolatileMember();

			while (_membersEnumerator.MoveNext())
			{
				member.MemberName = _membersEnumerator.Current;
				yield return member;
			}
			yield break;
		}

		public IEnumerator<IMember> GetEnumerator()
		{
			_membersEnumerator.Reset();

			while (_membersEnumerator.MoveNext())
			{
				// Unlike the volatile version, each name gets its own Member, so the yielded
				// objects can be kept.
				yield return new Builder.Lists.Member(_membersEnumerator.Current);
			}
			yield break;
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}
		#endregion

		#region Private Fields
		readonly IEnumerator<string> _membersEnumerator;
		#endregion
	}
}

/*
 * Wraps another member list so that every member it yields passes through a decorator, which then
 * renders or names the member its own way. The volatile path reuses one decorator over the inner
 * list's volatile members, while the stable path clones the decorator for each member so the
 * results can be kept.
 */
using System.Collections;
using System.Collections.Generic;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Lists
{
	/// <summary>
	/// Lista dekorowanych f-cja dekoratora składowych.
	/// </summary>
	internal class DecorableMembers : IMembers
	{
		#region Constructors
		public DecorableMembers(IMembers members, IMemberDecorator decorator)
		{
			_members = members;
			_decorator = decorator;
		}
		#endregion

		#region IMembers Members
		public IEnumerator<IMember> GetVolatileMemberEnumerator()
		{
			IEnumerator<IMember> itemsEnumerator = _members.GetVolatileMemberEnumerator();

			while (itemsEnumerator.MoveNext())
			{
				// The one decorator is re-pointed at each inner member, so every yielded item is
				// the same object; GenerateMDX relies on this path and writes each item before the
				// next step.
				_decorator.SetMember(itemsEnumerator.Current);
				yield return _decorator;
			}
			yield break;
		}

		public IEnumerator<IMember> GetEnumerator()
		{
			IEnumerator<IMember> itemsEnumerator = _members.GetEnumerator();
			IMemberDecorator decoratorClone = _decorator.Clone();

			while (itemsEnumerator.MoveNext())
			{
				// A fresh clone per member keeps earlier yielded items tied to their own member;
				// each decorator's Clone builds a new instance with the same settings, such as the
				// sibling index.
				decoratorClone = _decorator.Clone();
				decoratorClone.SetMember(itemsEnumerator.Current);

				yield return decoratorClone;
			}
			yield break;
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}
		#endregion

		#region IResult Members
		public void GenerateMDX(MdxCommand command)
		{
			SeparatedListResultHelper.GenerateSeparatedList(command, GetVolatileMemberEnumerator());
		}
		#endregion

		#region Private Fields
		private readonly IMembers _members;
		private readonly IMemberDecorator _decorator;
		#endregion
	}
}

/*
 * Assembles a whole MDX statement from its pieces. Select writes WITH only when it holds
 * calculated members, then SELECT and the axes, then FROM and WHERE each only when set. With and
 * From write their own keywords, and MembersBuilder makes plain member lists or lists wrapped in a
 * default-member decorator.
 */
using System.Collections.Generic;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Atoms;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Lists;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.MemberDecorators;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Builders
{
	/// <summary>[WITH …] SELECT axes FROM cube [WHERE slicer].</summary>
	internal class Select : ISelect
	{
		private readonly IAxes _axes;

		public Select(IAxes axes)
		{
			_axes = axes;
		}

		public IWith With { get; set; }
		public IFrom From { get; set; }
		public ISet Where { get; set; }

		public void GenerateMDX(MdxCommand command)
		{
			// A With that holds no members is skipped, which avoids a bare "WITH" keyword before
			// SELECT.
			if (With != null && !With.IsEmpty)
			{
				With.GenerateMDX(command);
				command.Append(" ");
			}
			command.Append("SELECT ");
			_axes.GenerateMDX(command);
			// With From left null, the statement ends after the axes.
			if (From != null)
			{
				command.Append(" ");
				From.GenerateMDX(command);
			}
			if (Where != null)
			{
				// The slicer writes its own braces or parentheses. A tuple gives, for example, "
				// WHERE ([Year].[2024])".
				command.Append(" WHERE ");
				Where.GenerateMDX(command);
			}
		}
	}

	/// <summary>WITH MEMBER … AS '…' MEMBER … (calculated members, space separated).</summary>
	internal class With : IWith
	{
		private readonly List<ICalculatedMember> _members = new List<ICalculatedMember>();

		public void AddCalculatedMember(ICalculatedMember member)
		{
			_members.Add(member);
		}

		public bool IsEmpty
		{
			get { return _members.Count == 0; }
		}

		public void GenerateMDX(MdxCommand command)
		{
			// Each member is preceded by one space, so two members give "WITH m1 m2".
			command.Append("WITH");
			foreach (ICalculatedMember member in _members)
			{
				command.Append(" ");
				member.GenerateMDX(command);
			}
		}
	}

	/// <summary>FROM cube (several cubes separated by ", ").</summary>
	internal class From : IFrom
	{
		private readonly IList<string> _cubes;

		/// <summary>
		/// A single cube becomes a one-item list, so both constructors share one output path.
		/// </summary>
		public From(string cube)
			: this(new List<string> { cube })
		{
		}

		public From(IList<string> cubes)
		{
			_cubes = cubes;
		}

		public void GenerateMDX(MdxCommand command)
		{
			command.Append("FROM ");
			// Cube names are written exactly as given, with no brackets added, so ["A", "B"] gives
			// "FROM A, B".
			command.Append(string.Join(", ", _cubes));
		}
	}

	/// <summary>Creates members and member lists, decorated through the factory's decorators.</summary>
	internal class MembersBuilder : IMembersBuilder
	{
		private readonly MemberDecoratorFactoryCommon _decoratorFactory;

		public MembersBuilder(MemberDecoratorFactoryCommon decoratorFactory)
		{
			_decoratorFactory = decoratorFactory;
		}

		public IMember CreateMember(string member)
		{
			return new Member(member);
		}

		public IMembers CreateMembers(IList<string> members)
		{
			return new Members(members);
		}

		public IMembers CreateDefaultMembers(IList<string> members)
		{
			// The members are wrapped in the factory's default-member decorator, and the factory
			// object decides which decorator is used.
			return new DecorableMembers(new Members(members), _decoratorFactory.CreateDefaultMember());
		}
	}
}

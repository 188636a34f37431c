using System.Collections.Generic;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces
{
	/// <summary>A piece of an MDX statement that writes its text into a command.</summary>
	public interface IResult
	{
		void GenerateMDX(MdxCommand command);
	}

	public interface IMember : IResult
	{
		string GetAsString();
	}

	/// <summary>A member object reused for each name while a list is walked.</summary>
	public interface IMemberVolatile : IMember
	{
		string MemberName { set; }
	}

	/// <summary>A member written through another (a property such as .DefaultMember of it).</summary>
	public interface IMemberDecorator : IMember
	{
		void SetMember(IMember member);
		IMemberDecorator Clone();
	}

	public interface IMembers : IResult, IEnumerable<IMember>
	{
		IEnumerator<IMember> GetVolatileMemberEnumerator();
	}

	public interface IMembersBuilder
	{
		IMember CreateMember(string member);
		IMembers CreateMembers(IList<string> members);
		IMembers CreateDefaultMembers(IList<string> members);
	}

	/// <summary>A set: {m1, m2, ...}.</summary>
	public interface ISet : IResult
	{
	}

	public interface IAxisName : IResult
	{
	}

	/// <summary>An axis: its set, dimension properties and name (… ON COLUMNS).</summary>
	public interface IAxis : IResult
	{
		ISet Set { get; set; }
	}

	public interface IAxes : IResult
	{
		void AddAxis(IAxis axis);
	}

	public interface IAxisBuilder
	{
		IAxes CreateAxes();
		IAxis CreateAxis();
		IAxis CreateAxis(IAxisName name);
		IAxis CreateAxis(IAxisName name, bool isNameAppended);
		IAxis CreateAxis(IAxisName name, IList<string> dimensionPropertiesMembers);
		IAxis CreateAxis(IAxisName name, IList<string> dimensionPropertiesMembers, bool isNameAppended);
	}

	public interface ICalculatedMember : IResult
	{
		IMember Member { get; }
	}

	/// <summary>The WITH part: calculated members.</summary>
	public interface IWith : IResult
	{
		void AddCalculatedMember(ICalculatedMember member);
		bool IsEmpty { get; }
	}

	public interface IFrom : IResult
	{
	}

	/// <summary>A whole SELECT statement: WITH, axes, FROM and slicer.</summary>
	public interface ISelect : IResult
	{
		IWith With { get; set; }
		IFrom From { get; set; }
		ISet Where { get; set; }
	}

	public interface IMdxBuilder
	{
		IMembersBuilder MembersBuilder { get; }
		IAxisBuilder AxisBuilder { get; }
		ISet CreateSet();
		ISet CreateSet(IMembers members);
		ISelect CreateSelect(IAxes axes);
		IWith CreateWith();
		IFrom CreateFrom(string cube);
		IFrom CreateFrom(IList<string> cubes);
		ICalculatedMember CreateCalculatedMember(string memebrName, string memberValue);
	}
}

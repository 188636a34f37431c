namespace Torvodex.Reporting.DatabaseInterfaces.MemberInfo
{
	/// <summary>One member to be read: its unique name.</summary>
	public interface IMemberReadingParams
	{
		string MemberUniqeName { get; }
	}

	/// <summary>What is to be fetched for the members of a <see cref="MemberReadingParamsBundle"/>.</summary>
	public class MemberGetParams
	{
	}
}

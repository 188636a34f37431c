using System.Collections.Generic;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator
{
	/// <summary>Writes the items of a list one after another, separated by ", ".</summary>
	internal static class SeparatedListResultHelper
	{
		internal static void GenerateSeparatedList<T>(MdxCommand command, IEnumerator<T> items)
			where T : IResult
		{
			bool first = true;
			while (items.MoveNext())
			{
				if (!first)
				{
					command.Append(", ");
				}
				first = false;
				items.Current.GenerateMDX(command);
			}
		}
	}

	/// <summary>The members read for one axis.</summary>
	public class MembersInfo
	{
	}
}

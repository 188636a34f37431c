/*
 * Collects axes in the order they are added and writes them in that order through the shared
 * separated-list helper; duplicates are kept.
 */
using System.Collections.Generic;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Axes
{
	internal class Axes : IAxes
	{
		#region IAxes Members
		public void GenerateMDX(MdxCommand command)
		{
			SeparatedListResultHelper.GenerateSeparatedList(command, _axes.GetEnumerator());
		}

		public void AddAxis(IAxis axis)
		{
			_axes.Add(axis);
		}
		#endregion

		#region Private Fields
		readonly IList<IAxis> _axes = new List<IAxis>();
		#endregion
	}
}

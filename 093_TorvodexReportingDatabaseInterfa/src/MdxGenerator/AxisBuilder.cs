/*
 * Factory that hands out an empty Axes collection and Axis objects built from an optional axis
 * name, an optional list of dimension property names and a flag for appending the name. Each call
 * returns a new object, so no two axes share state through this builder.
 */
using System.Collections.Generic;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Atoms;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Axes;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;
using Axis = Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Axes.Axis;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator
{
	/// <summary>
	/// Wykorzystywany przez klasę QueryGenerator.
	/// </summary>
	internal class AxisBuilder : IAxisBuilder
	{
		#region IColBuilder Members
		public IAxes CreateAxes()
		{
			return new Builder.Axes.Axes();
		}
		public IAxis CreateAxis()
		{
			return new Axis();
		}
		public IAxis CreateAxis(IAxisName name)
		{
			return new Axis(name);
		}
		public IAxis CreateAxis(IAxisName name, bool isNameAppended)
		{
			return new Axis(name, isNameAppended);
		}
		/// <summary>
		/// The list is wrapped in a Members object, which takes the list's enumerator here and
		/// replays it on every MDX generation, so this same list instance keeps backing the axis
		/// afterwards.
		/// </summary>
		public IAxis CreateAxis(IAxisName name, IList<string> dimensionPropertiesMembers)
		{
			return new Axis(name, new Members(dimensionPropertiesMembers));
		}
		public IAxis CreateAxis(IAxisName name, IList<string> dimensionPropertiesMembers, bool isNameAppended)
		{
			return new Axis(name, new Members(dimensionPropertiesMembers), isNameAppended);
		}
		#endregion
	}
}

/*
 * Writes the axis part of an MDX SELECT. An axis writes its set, or "{}" when none is given, then
 * an optional DIMENSION PROPERTIES list, then " ON " and its name. The name class turns indexes 0
 * to 4 into the standard axis names and every other index into AXIS(n).
 */
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Atoms;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Axes
{
	/// <summary>Name of an axis: COLUMNS, ROWS, PAGES, SECTIONS, CHAPTERS, then AXIS(n).</summary>
	internal class AxisName : IAxisName
	{
		private static readonly string[] Names = { "COLUMNS", "ROWS", "PAGES", "SECTIONS", "CHAPTERS" };
		private readonly int _index;

		public AxisName(int index)
		{
			_index = index;
		}

		public void GenerateMDX(MdxCommand command)
		{
			// For example, index 1 writes ROWS, index 5 writes AXIS(5), and a negative index such
			// as -1 writes AXIS(-1).
			if (_index >= 0 && _index < Names.Length)
			{
				command.Append(Names[_index]);
			}
			else
			{
				command.Append("AXIS(");
				command.Append(_index);
				command.Append(")");
			}
		}
	}

	/// <summary>One axis: its set, then DIMENSION PROPERTIES where given, then ON name where appended.</summary>
	internal class Axis : IAxis
	{
		private readonly IAxisName _name;
		private readonly Members _dimensionProperties;
		private readonly bool _isNameAppended;

		/// <summary>
		/// The parameterless axis is COLUMNS, with its name appended.
		/// </summary>
		public Axis()
			: this(new AxisName(0))
		{
		}

		public Axis(IAxisName name)
			: this(name, null, true)
		{
		}

		public Axis(IAxisName name, bool isNameAppended)
			: this(name, null, isNameAppended)
		{
		}

		public Axis(IAxisName name, Members dimensionProperties)
			: this(name, dimensionProperties, true)
		{
		}

		public Axis(IAxisName name, Members dimensionProperties, bool isNameAppended)
		{
			_name = name;
			_dimensionProperties = dimensionProperties;
			_isNameAppended = isNameAppended;
		}

		public ISet Set { get; set; }

		/// <summary>
		/// A typical result is "{[A], [B]} DIMENSION PROPERTIES [P] ON ROWS".
		/// </summary>
		public void GenerateMDX(MdxCommand command)
		{
			(Set ?? Builder.Set.Set.Empty).GenerateMDX(command);
			if (_dimensionProperties != null)
			{
				command.Append(" DIMENSION PROPERTIES ");
				_dimensionProperties.GenerateMDX(command);
			}
			// If isNameAppended is false or the name is null, " ON " and the name are left out and
			// the set stands alone.
			if (_isNameAppended && _name != null)
			{
				command.Append(" ON ");
				_name.GenerateMDX(command);
			}
		}
	}
}

/*
 * Carries the per-axis state gathered while an axis is prepared: a growing list of MembersInfo
 * entries, an optional enumerator over dimension property names and the axis name. Both the
 * enumerator and the name may be null, and the parameterless and name-only constructors pass null
 * for the enumerator.
 */
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Axes;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;
using System.Collections.Generic;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator
{
	/// <summary>
	/// Wykorzystywany z wnętrzu metod klasy IQueryFixesAxis2005
	/// </summary>
	class AxisParams
	{
		internal AxisParams()
			: this(null, null)
		{
		}

		internal AxisParams(AxisName axisName)
			: this(null, axisName)
		{
		}

		internal AxisParams(IEnumerator<string> dimensionPropertiesEnumerator, AxisName axisName)
		{
			// The list always starts empty and the MembersInfo getter returns this same instance,
			// not a copy.
			this._membersInfo = new List<MembersInfo>();
			this._dimensionPropertiesEnumerator = dimensionPropertiesEnumerator;
			this._axisName = axisName;
		}

		public IList<MembersInfo> MembersInfo
		{
			get
			{
				return _membersInfo;
			}
		}

		internal IEnumerator<string> DimensionPropertiesEnumerator
		{
			get
			{
				return _dimensionPropertiesEnumerator;
			}
		}

		internal IAxisName AxisName
		{
			get
			{
				return _axisName;
			}
		}

		internal bool HasDimensionProperties
		{
			// True only when an enumerator was supplied; an empty enumerator still counts.
			get { return this._dimensionPropertiesEnumerator != null; }
		}

		internal void AddMembersInfo(MembersInfo axisMembersInfo)
		{
			this._membersInfo.Add(axisMembersInfo);
		}

		private readonly IList<MembersInfo> _membersInfo;
		private readonly IEnumerator<string> _dimensionPropertiesEnumerator;
		private readonly IAxisName _axisName;
	}
}

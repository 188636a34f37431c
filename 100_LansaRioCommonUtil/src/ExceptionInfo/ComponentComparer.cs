/*
 * Orders Component objects by handing their Id values to Comparer.Default; an argument that is not
 * a Component throws on the cast.
 */
using System;
using System.Collections;

namespace LansaRio.Common.Util.ExceptionInfo
{
	/// <summary>
	/// Compares components by their identifiers.
	/// </summary>
	public class ComponentComparer : IComparer
	{
		public ComponentComparer()
		{
		}
		
		public int Compare(object x, Object y)
		{
			Component c1 = (Component)x;
			Component c2 = (Component)y;
			return Comparer.Default.Compare(c1.Id, c2.Id);
		}
		
	}
}

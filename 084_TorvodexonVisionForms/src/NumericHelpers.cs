using System;
using System.Windows.Forms;

namespace Torvodex.onVision.Forms {

	/// <summary>
	/// Helper methods for working with numerics
	/// </summary>
	internal class NumericHelpers
	{
		/// <summary>
		/// Ensures, that value is not out of boundaries
		/// </summary>
		/// <typeparam name="T">Value type, which implements IComparable</typeparam>
		/// <param name="value">Value being tested</param>
		/// <param name="min">Minimum value</param>
		/// <param name="max">Maximum value</param>
		/// <returns>New value</returns>
		public static T EnsureBoundaries<T>(T value, T min, T max)
			where T : IComparable<T>
		{
			// Min is tested first. Examples with bounds 0..10: 15 gives 10, -3 gives 0, 7 stays 7.
			// If min > max, values below min return min.
			if (value.CompareTo(min) < 0)
				return min;
			if (value.CompareTo(max) > 0)
				return max;
			return value;
		}

		/// <summary>
		/// Checks, that value is between left and right boundaries
		/// </summary>
		/// <typeparam name="T">Value type, which implements IComparable</typeparam>
		/// <param name="value">value being tested</param>
		/// <param name="min">Minimum value</param>
		/// <param name="max">Maximum value</param>
		/// <returns>true if value is within boundaries</returns>
		public static bool CheckBoundaries<T>(T value, T min, T max)
			where T : IComparable<T>
		{
			// Both bounds are inclusive: 0 and 10 pass for bounds 0..10, but 11 fails.
			if (value.CompareTo(min) < 0)
				return false;
			if (value.CompareTo(max) > 0)
				return false;
			return true;
		}
	}
}

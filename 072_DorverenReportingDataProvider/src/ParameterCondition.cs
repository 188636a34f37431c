/*
 * Names the comparisons a parameter's preconfigured Condition can hold: equality, null and truth
 * tests, bounds, ranges, lists and text patterns.
 */
namespace Dorveren.Reporting.DataProvider
{
	// parameter conditions
	public enum ParameterCondition
	{
		Unknown,
		Equal,
		NotEqual,
		IsNull,
		IsNotNull,
		IsTrue,
		GreaterThan,
		GreaterThanOrEqual,
		LessThan,
		LessThanOrEqual,
		BetweenInclusive,
		BetweenNonInclusive,
		NotBetweenInclusive,
		NotBetweenNonInclusive,
		InList,
		NotInList,
		Like,
		StartsWith,
		EndsWith,
		Includes,
		NotStartsWith,
		NotEndsWith,
		NotLike,
		NotIncludes
	};
}

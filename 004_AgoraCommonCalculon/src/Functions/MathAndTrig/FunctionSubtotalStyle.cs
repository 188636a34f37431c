/*
 * Numbers the aggregations a subtotal can apply, 1 to 11, plus a second set for the same
 * aggregations when hidden values are skipped.
 */
namespace Agora.Common.Calculon.Functions.MathAndTrig
{
  public enum FunctionSubtotalStyle
  {
    Average = 1,
    Count = 2,
    CountA = 3,
    Max = 4,
    Min = 5,
    Product = 6,
    StDev = 7,
    StDevP = 8,
    Sum = 9,
    Var = 10,
    VarP = 11,
    /// <summary>
    /// Each hidden-value member is its base code plus 100, so Sum 9 becomes 109.
    /// </summary>
    IgnoreHiddenValuesAverage = Average + 100,
    IgnoreHiddenValuesCount = Count + 100,
    IgnoreHiddenValuesCountA = CountA + 100,
    IgnoreHiddenValuesMax = Max + 100,
    IgnoreHiddenValuesMin = Min + 100,
    IgnoreHiddenValuesProduct = Product + 100,
    IgnoreHiddenValuesStDev = StDev + 100,
    IgnoreHiddenValuesStDevP = StDevP + 100,
    IgnoreHiddenValuesSum = Sum + 100,
    IgnoreHiddenValuesVar = Var + 100,
    IgnoreHiddenValuesVarP = VarP + 100,
  }
}

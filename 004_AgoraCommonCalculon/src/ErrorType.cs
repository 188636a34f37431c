using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon
{
  /// <summary>
  /// Error kinds a formula can produce. None marks the absence of an error; the numbers in the
  /// comments below match the declaration order.
  /// </summary>
  public enum ErrorType
  {
    None,
    /// <summary>
    /// 1:Value cannot be resolved.
    /// </summary>
    Value,
    /// <summary>
    /// 2:Bad reference.
    /// </summary>
    Reference,
    /// <summary>
    /// 3:Not Applicable;  Unable to locate a value
    /// </summary>
    NotApplicable,
    /// <summary>
    /// 4:Divide by Zero.
    /// </summary>
    DivisionByZero,
    /// <summary>
    /// 5:Null.  No value is returned
    /// </summary>
    Null,
    /// <summary>
    /// 6:Invalid Numeric Result.  Value is too low or too high.
    /// </summary>
    Number,
    /// <summary>
    /// 7:Bad Name.  Unable to resolve identifier to reference.
    /// </summary>
    Name
  }
}

using System;

namespace Agora.Common.Calculon
{
  /// <summary>
  /// Each value is a distinct power of two. Unknown marks a result whose type cannot be settled
  /// until it is evaluated, and callers re-check ReturnType after ToValue.
  /// </summary>
  public enum Identities
    : int
  {
    /// <summary>
    /// Can attempt to convert what ever is present into a number value.
    /// </summary>
    Number = 1,
    /// <summary>
    /// Will attempt to convert what ever is present into a string value.
    /// </summary>
    String = 2,
    /// <summary>
    /// Will attempt to convert what ever is present into a boolean value.
    /// </summary>
    Boolean = 4,
    /// <summary>
    /// Will attempt to convert what ever is present into a date value.
    /// </summary>
    Date = 8,
    /// <summary>
    /// A value cannot be determined.  All is lost.
    /// </summary>
    Unknown = 16,
  }

  /// <summary>
  /// A contract for providing references to the calculation parser.
  /// </summary>
  /// <example>
  /// Workbook.ResolveReference(string code)
  /// {
  ///   return workbook.GetSheet(0).GetCell(1,1) as CalculationReference;
  /// }
  /// </example>
  public interface ReferenceProvider
  {
    /// <summary>
    /// Returns a CalculationReference instance if the code can be resolved, null if it cannot.
    /// </summary>
    CalculationReference ResolveReference(string code, ref bool wasResolved, ReferenceProviderList providers, Calculatable sender);

    /// <summary>
    /// Returns a Calculatable instance if the function can be resolved, null if it cannot.
    /// </summary>
    Calculatable ResolveFunction(string functionName, string parameters, ref bool wasResolved, ReferenceProviderList providers, Calculatable sender);

    /// <summary>
    /// Resolves the date in to whatever contextually needed.
    /// </summary>
    object ResolveDate(DateTime value, ref Identities returnType, ref bool wasHandled);

    /// <summary>
    /// Resolves the boolean in to whatever contextually needed.
    /// </summary>
    object ResolveBool(bool value, ref Identities returnType, ref bool wasHandled);

    /// <summary>
    /// Resolves the string to properly contextual type.
    /// </summary>
    object ResolveString(string value, ref Identities returnType, ref bool wasHandled);
  }
}

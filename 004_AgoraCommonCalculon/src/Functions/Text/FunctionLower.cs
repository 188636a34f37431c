/*
 * Implements a LOWER text function that returns one parameter's text in lowercase. The constructor
 * resolves the parameter string, throws unless exactly one parameter results, and reports a
 * collection argument to the providers instead of throwing. ToStringValue evaluates the parameter,
 * treats an empty reference as an empty string and lowercases the result; ToValue returns that
 * same string.
 */
using Agora.Common.Calculon.Calculations;
using System;

namespace Agora.Common.Calculon.Functions.Text
{
  class FunctionLower
    : FunctionBase
  {
    #region Variables
    private const string _functionName = "LOWER";
    #endregion

    #region Constructor
    public FunctionLower(string parameters, ReferenceProviderList providers)
    {
      // Fills Parameters, which must exist before the count check that follows.
      ResolveParameters(parameters, providers);

      if (Parameters.Count != 1)
        throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter");

      if (Parameters[0].IsCollection)
        providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported"));
    }
    #endregion
    #region Display
    /// <summary>
    /// Outputs this instance as a calculation readable string.
    /// </summary>
    /// <returns>
    /// The calculation representation of this instance.
    /// </returns>
    /// <example>LOWER([@A1])</example>
    public override string Display()
    {
      return DisplayFunction(_functionName);
    }
    #endregion

    #region Value
    public override object ToValue()
    {
      return ToStringValue();
    }

    public override string ToStringValue()
    {
      object val;
      string value = "";

      //Resolve the value
      if (Parameters[0].IsReference && (Parameters[0] as CalculationIdentity).Reference.IsEmpty)
        value = "";
      else
      {
        // An empty reference skips evaluation and yields an empty string; otherwise an Unknown
        // ReturnType after evaluating throws rather than lowercasing an unresolved value.
        val = Parameters[0].ToValue();
        if (Parameters[0].ReturnType == Identities.Unknown)
          throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");

        value = val.ToString();
      }

      // ToLower with no arguments uses the current culture's casing rules, so results can differ
      // between cultures.
      return value.ToLower();
    }
    #endregion

    #region Properties
    public override Identities ReturnType
    {
      // String is returned without evaluating the parameter, matching what ToValue produces.
      get { return Identities.String; }
    }

    public override int ParameterDescriptionCount
    {
      get { return 1; }
    }
    #endregion

    #region Descriptions
    public override string GetParameterDescriptionAt(int index)
    {
      return "LOWER(value)";
    }

    public override string GetFunctionDescriptionAt(int index)
    {
      return "Returns the text representation of value converted to lowercase.";
    }
    #endregion
  }
}

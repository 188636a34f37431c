/*
 * Implements a FIND text function that returns the 1-based position of one value's text inside
 * another's. The constructor resolves the parameter string into Parameters, throws on a wrong
 * count and reports collection arguments to the providers instead of throwing. ToNumberValue turns
 * the first two parameters into strings, reads an optional start position and searches with
 * string.IndexOf, converting between 1-based and 0-based positions. ToValue and ReturnType both
 * report the result as a number.
 */
using Agora.Common.Calculon.Calculations;
using System;

namespace Agora.Common.Calculon.Functions.Text
{
  class FunctionFind
    : FunctionBase
  {
    #region Variables
    /// <summary>
    /// Used in Display, in every error message and in the parameter description.
    /// </summary>
    private string _functionName = "FIND";
    #endregion

    #region Constructor
    public FunctionFind(string parameters, ReferenceProviderList providers)
    {
      // Must run first, because the count check and the loop below read the Parameters it fills.
      ResolveParameters(parameters, providers);

      // A wrong count throws at once, since ToNumberValue reads Parameters[0] and Parameters[1]
      // with no further checks.
      if (Parameters.Count < 2 || Parameters.Count > 3)
        throw new InvalidFunctionParameterException(_functionName, "Requires at least 2 and at most 3 parameters");

      for (int i = 0; i < Parameters.Count; i++)
      {
        // A collection argument is recorded through providers.AddException rather than thrown, so
        // construction still completes.
        if (Parameters[i].IsCollection)
          providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));

        if (i > 2)
          if (Parameters[i].ReturnType != Identities.Number && Parameters[i].ReturnType != Identities.Unknown)
            providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter " + (i + 1).ToString() + ")"));
      }
    }
    #endregion
    #region Display
    /// <summary>
    /// Outputs this instance as a calculation readable string.
    /// </summary>
    /// <returns>
    /// The calculation representation of this instance.
    /// </returns>
    /// <example>FIND([@A1], [@A2], 3)</example>
    public override string Display()
    {
      return DisplayFunction(_functionName);
    }
    #endregion

    #region Value
    public override object ToValue()
    {
      return ToNumberValue();
    }

    public override decimal ToNumberValue()
    {
      object val;
      string value = "";
      string searchValue = "";
      decimal startingPosition = 1;

      //First calculate the value
      if (Parameters[0].IsReference && (Parameters[0] as CalculationIdentity).Reference.IsEmpty)
        value = "";
      else
      {
        // ReturnType is read after ToValue, so a parameter whose type is only settled by
        // evaluating it is judged on its evaluated type; Unknown at that point throws. An empty
        // reference skips evaluation and becomes an empty string.
        val = Parameters[0].ToValue();
        if (Parameters[0].ReturnType == Identities.Unknown)
          throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");

        value = val.ToString();
      }

      //Next calculate the search value
      if (Parameters[1].IsReference && (Parameters[1] as CalculationIdentity).Reference.IsEmpty)
        searchValue = "";
      else
      {
        val = Parameters[1].ToValue();
        if (Parameters[1].ReturnType == Identities.Unknown)
          throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 2)");

        searchValue = val.ToString();
      }

      //Next calculate the start position
      if (Parameters.Count > 2)
      {
        // With no third parameter the start stays 1. A Number is used directly, an Unknown
        // parameter is evaluated and rechecked, and any other type throws.
        switch (Parameters[2].ReturnType)
        {
          case Identities.Number:
            startingPosition = Parameters[2].ToNumberValue();
            break;
          case Identities.Unknown:
            val = Parameters[2].ToValue();
            // The cast unboxes val, so ToValue must have returned a decimal here.
            if (Parameters[2].ReturnType == Identities.Number)
              startingPosition = (decimal)val;
            else
              throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)");

            break;
          default:
            throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)");
        }
      }

      // startingPosition is 1-based while IndexOf takes a 0-based index, truncated by the int
      // cast: FIND("b", "abcb", 3) searches from index 2, finds index 3 and returns 4. A start
      // below 1, or more than one past the end of the searched text, makes IndexOf throw
      // ArgumentOutOfRangeException.
      int pos = searchValue.IndexOf(value, (int)(startingPosition - 1));
      // No match is signalled by throwing, so there is no numeric not-found result.
      if (pos == -1)
        throw new Exception("Not found");
      else
        return pos + 1;
    }
    #endregion

    #region Properties
    public override Identities ReturnType
    {
      // Fixed as Number without evaluating, matching the decimal that ToValue returns.
      get { return Identities.Number; }
    }

    public override int ParameterDescriptionCount
    {
      get { return 1; }
    }
    #endregion

    #region Descriptions
    public override string GetParameterDescriptionAt(int index)
    {
      // Only one description is exposed, so index is ignored; the bracketed third argument marks
      // it as optional.
      return _functionName + "(valueToFind, valueToSearch, [startIndex])";
    }

    public override string GetFunctionDescriptionAt(int index)
    {
      return "Return the index of the text representation of valueToFind in the text representation of stringToSearch starting at startIndex.";
    }
    #endregion
  }
}

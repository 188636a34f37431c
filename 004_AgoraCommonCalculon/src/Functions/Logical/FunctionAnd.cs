using System;

namespace Agora.Common.Calculon.Functions.Logical
{
    /// <summary>
    /// Spreadsheet AND over booleans and ranges. It stops at the first false value. An argument
    /// that is not a boolean throws when it is evaluated.
    /// </summary>
    internal class FunctionAnd : FunctionBase
    {
        private const string _functionName = "AND";

        public FunctionAnd(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            // make sure parameters count is correct
            if (Parameters.Count == 0)
            {
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 or more parameters");
            }

            // only these data types are allowed
            for (int i = 0; i < Parameters.Count; i++)
            {
                if (Parameters[i].ReturnType != Identities.Boolean &&
                    Parameters[i].ReturnType != Identities.Unknown)
                {
                    // A type mismatch is recorded on the providers and does not throw, so the rest
                    // of the formula can still be parsed. Unknown types are checked only when they
                    // are evaluated.
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean"));
                }

                // not logical to check IsEmpty here or ReturnType of Empty
                // because an empty range is treated as a logicial value in
                // Excel.. Let's not throw excepeptions and act like Excel.
            }
        }

        public override string Display()
        {
            return DisplayFunction(_functionName);
        }

        public override object ToValue()
        {
            return ToBooleanValue();
        }

        public override bool ToBooleanValue()
        {
            bool rt = true;
            // Despite its name, this flag becomes true once at least one boolean has been seen.
            bool empty = false;
            for (int p = 0; p < Parameters.Count; p++)
            {
                if (Parameters[p].IsCollection)
                {
                    var enumerator = Parameters[p].GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        switch (enumerator.Current.ReturnType)
                        {
                            case Identities.Boolean:
                                rt &= enumerator.Current.ToBooleanValue();
                                empty = true;
                                // if we are false whatever comes is false..
                                break;
                            case Identities.Unknown:
                                // this resolves the actual value / reference
                                var value = enumerator.Current.ToValue();
                                // The return type is read again after ToValue, because evaluation
                                // is what settles an unknown type.
                                if (enumerator.Current.ReturnType == Identities.Boolean)
                                {
                                    rt &= (bool)value;
                                    empty = true;
                                }
                                else
                                {
                                    // no value of type boolean
                                    throw new InvalidFunctionParameterException(_functionName,
                                        "Only the following data types are supported: boolean");
                                }
                                break;
                            default:
                                throw new InvalidFunctionParameterException(_functionName,
                                    "Only the following data types are supported: boolean");
                        }
                        if (rt == false)
                        {
                            // this is a shortcut since no matter what comes
                            // after we are false.. (lazy evaluation)
                            return false;
                        }
                    }
                }
                else
                {
                    // not a collection
                    switch (Parameters[p].ReturnType)
                    {
                        case Identities.Boolean:
                            rt &= Parameters[p].ToBooleanValue();
                            empty = true;
                            // if we are false whatever comes is false..
                            break;
                        case Identities.Unknown:
                            // this resolves the actual value / reference
                            var value = Parameters[p].ToValue();
                            if (Parameters[p].ReturnType == Identities.Boolean)
                            {
                                rt &= (bool)value;
                                empty = true;
                            }
                            else
                            {
                                // no value of type boolean
                                throw new InvalidFunctionParameterException(_functionName,
                                    "Only the following data types are supported: boolean");
                            }
                            break;
                        default:
                            throw new InvalidFunctionParameterException(_functionName,
                                "Only the following data types are supported: boolean");
                    }
                    if (rt == false)
                    {
                        // this is a shortcut since no matter what comes
                        // after we are false.. (lazy evaluation)
                        return false;
                    }
                }
            }
            // If no boolean value was found anywhere, for example when every argument is an empty
            // range, the result is false and not true.
            if (!empty)
            {
                // the only thing here should be empty ranges
                return false;
            }
            return rt;
        }

        public override Identities ReturnType
        {
            get { return Identities.Boolean; }
        }

        public override int ParameterDescriptionCount
        {
            get { return 1; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "AND(logical1, [logical2], ...)";
        }

        public override bool IsAggregator
        {
            get
            {
                return true;
            }
        }


        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns true if all of its arguments are true.";
        }

    }
}

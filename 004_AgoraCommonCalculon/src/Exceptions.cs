using System;

namespace Agora.Common.Calculon
{
    /// <summary>
    /// Invalid parameter or conditions exception
    /// </summary>
    public class InvalidOperatorExpressionException : Exception
    {
        /// <summary>
        /// The base Exception is built without a message. The text is kept here and returned
        /// through the overridden Message.
        /// </summary>
        string _operatorName;
        string _message;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="operatorName">Operator name</param>
        /// <param name="message">Error Message</param>
        public InvalidOperatorExpressionException(string operatorName, string message)
        {
            _operatorName = operatorName;
            _message = message;
        }

        /// <summary>
        /// Full exception messages
        /// </summary>
        public override string Message
        {
            get
            {
                // Example: operator "+" with the message "bad" gives "Invalid expression in
                // operator '+' - bad".
                return "Invalid expression in operator '" + _operatorName + "' - " + _message;
            }
        }

        /// <summary>
        /// Error message
        /// </summary>
        public string ParameterMessage
        {
            get
            {
                return _message;
            }
        }

        /// <summary>
        /// Operator name
        /// </summary>
        public string FunctionName
        {
            // This returns the operator name. The property is called FunctionName so it has the
            // same name as on InvalidFunctionParameterException.
            get
            {
                return _operatorName;
            }
        }
    }

    /// <summary>
    /// Unknown function
    /// </summary>
    public class UnknownFunctionException : Exception
    {
        string _functionName;
        /// <summary>
        /// The parameter text is kept for callers to read, but it is left out of Message.
        /// </summary>
        string _parameters;
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="functionName">Function name</param>
        /// <param name="parameters">Parameters</param>
        public UnknownFunctionException(string functionName, string parameters)
        {
            _functionName = functionName;
            _parameters = parameters;
        }

        /// <summary>
        /// Full exception messages
        /// </summary>
        public override string Message
        {
            get
            {
                return "Unknown Function '" + _functionName + "'.";
            }
        }

        /// <summary>
        /// Function name
        /// </summary>
        public string FunctionName
        {
            get
            {
                return _functionName;
            }
        }

        /// <summary>
        /// Parameters
        /// </summary>
        public string Parameters
        {
            get { return _parameters; }
        }
    }

    /// <summary>
    /// Function parameter is not valid
    /// </summary>
    public class InvalidFunctionParameterException : Exception
    {
        /// <summary>
        /// The base Exception is built without a message, so Message is overridden to put the
        /// function name and the detail together.
        /// </summary>
        string _functionName;
        string _message;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="functionName">Function name</param>
        /// <param name="message">Error message</param>
        public InvalidFunctionParameterException(string functionName, string message)
        {
            _functionName = functionName;
            _message = message;
        }

        /// <summary>
        /// Full exception messages
        /// </summary>
        public override string Message
        {
            get
            {
                // Example: "NETWORKDAYS" with "Requires 3 parameters" gives "Invalid Function
                // Parameters 'NETWORKDAYS' - Requires 3 parameters".
                return "Invalid Function Parameters '" + _functionName + "' - " + _message;
            }
        }

        /// <summary>
        /// Error message
        /// </summary>
        public string ParameterMessage
        {
            // ParameterMessage holds only the detail text, without the prefix that Message adds.
            get
            {
                return _message;
            }
        }

        /// <summary>
        /// Function name
        /// </summary>
        public string FunctionName
        {
            get
            {
                return _functionName;
            }
        }
    }

    /// <summary>
    /// Function name is not valid
    /// </summary>
    public class InvalidFunctionException : Exception
    {
        string _functionName;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="functionName">Function name</param>
        public InvalidFunctionException(string functionName)
        {
            _functionName = functionName;
        }

        /// <summary>
        /// Full exception messages
        /// </summary>
        public override string Message
        {
            get
            {
                return "Invalid Function '" + _functionName + "'.";
            }
        }

        /// <summary>
        /// Function name
        /// </summary>
        public string FunctionName => _functionName;
    }

    /// <summary>
    /// Unknown reference found function name
    /// </summary>
    public class UnknownReferenceException : Exception
    {
        /// <summary>
        /// This starts as an empty string but is always set by the constructor, so it is null if
        /// null is passed in.
        /// </summary>
        string _code = "";

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="code">Function name</param>
        public UnknownReferenceException(string code)
        {
            _code = code;
        }

        /// <summary>
        /// Full exception messages
        /// </summary>
        public override string Message
        {
            get
            {
                return "Unknown Reference '" + _code + "'.";
            }
        }

        /// <summary>
        /// Reference code
        /// </summary>
        public string Code => _code;

    }

    /// <summary>
    /// Function has no result
    /// </summary>
    public class FunctionHasNotApplicableException : Exception
    {
        string _functionName;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="functionName">Function name</param>
        public FunctionHasNotApplicableException(string functionName)
        {
            _functionName = functionName;
        }

        /// <summary>
        /// Full exception message
        /// </summary>
        public override string Message
        {
            // Example: "SUM" gives "Function 'SUM' has no valid result."
            get { return "Function '" + _functionName + "' has no valid result."; }
        }

        /// <summary>
        /// Function name
        /// </summary>
        public string FunctionName => _functionName;
    }

    /// <summary>
    /// Function has a null value result
    /// </summary>
    public class FunctionHasNullResultException : Exception
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public FunctionHasNullResultException()
        {
        }

        /// <summary>
        /// Full exception message
        /// </summary>
        public override string Message
        {
            // This message is a fixed text and carries no function name.
            get { return "a null value result."; }
        }
    }
}

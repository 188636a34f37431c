using System.Collections;

namespace LansaRio.Common.Util.Error
{
	/// <summary>
	/// EmptyCollectionArgumentException base class for methods that throw an exception
	/// when a collection argument passed to the method is empty
	/// </summary>
	public class EmptyCollectionArgumentException : SSException
	{
        /// <summary>
        /// Placeholder {0} in the detail text receives the argument name.
        /// </summary>
        internal const string __SSRES__USER = 
            "The collection argument is empty.";

        /// <summary>
        /// The argument is passed in the base constructor's object array, where it fills {0}.
        /// </summary>
        internal const string __SSRES__DETAIL = 
            "The collection argument '{0}' was empty.";

        /// <summary>
        /// This is the identifier the fault detail writes as ExceptionId.
        /// </summary>
        internal const string EXCEPTION_ID = "1-3";

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="argumentName">the name of the collection argument</param>
        public EmptyCollectionArgumentException(string argumentName) :
			base(new object[] {argumentName}) { }

        /// <summary>
        /// Checks that the specified parameters are valid, throwing an exception otherwise
        ///
        /// Example:
        /// EmptyCollectionArgumentException.Check("customArgumentName", customArgumentCollection);
        ///
        ///  will throw an EmptyCollectionArgumentException with a message of "The collection argument 'customArgumentName' was empty." if customArgumentCollection is empty.
        /// </summary>
        /// <param name="argumentName">the argument name</param>
        /// <param name="argumentValue">the argument value</param>
        public static void Check(string argumentName, ICollection argumentValue)
        {
            // first check that the collection isn't null
            NullArgumentException.Check(argumentName, argumentValue);

            // then check that the collection has at least one element
            if (argumentValue.Count == 0)
            {
                // Reached only after the null check, so Count is safe to read.
                throw new EmptyCollectionArgumentException(argumentName);
            }
        }
	}
}

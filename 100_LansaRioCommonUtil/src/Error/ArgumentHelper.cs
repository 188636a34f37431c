using System;
using System.Collections;
using System.Collections.Generic;
using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Error
{
    /// <summary>
    /// Static facade over the argument exception types; each method passes its arguments straight
    /// to the matching exception's Check, so callers get the same exception and naming either way.
    /// </summary>
    public class ArgumentHelper
    {
        /// <summary>
        /// Private constructor so the class is only used through its static methods.
        /// </summary>
        private ArgumentHelper() {}

        /// <summary>
        /// Checks the passed in value with NullArgumentException.Check.
        /// </summary>
        /// <param name="argumentName">The name of the argument</param>
        /// <param name="argumentValue">The argument's value</param>
        public static void CheckNotNull(string argumentName, Object argumentValue)
        {
            NullArgumentException.Check(argumentName, argumentValue);
        }

        /// <summary>
        /// Checks the passed in value with EmptyStringArgumentException.Check.
        /// </summary>
        /// <param name="argumentName">The name of the argument</param>
        /// <param name="argumentValue">The argument's value</param>
        public static void CheckNotEmpty(string argumentName, string argumentValue)
        {
            EmptyStringArgumentException.Check(argumentName, argumentValue);
        }

        /// <summary>
        /// Checks the passed in collection with EmptyCollectionArgumentException.Check.
        /// </summary>
        /// <param name="argumentName">The name of the argument</param>
        /// <param name="argumentValue">The argument's value</param>
        public static void CheckNotEmpty(string argumentName, ICollection argumentValue)
        {
            // The ICollection overload is picked for non-generic collections and arrays; a generic
            // collection that doesn't also implement ICollection won't bind here.
            EmptyCollectionArgumentException.Check(argumentName, argumentValue);
        }

        /// <summary>
        /// Checks the passed in value with EmptyStringArgumentException.Check.
        /// </summary>
        /// <param name="argumentName">The name of the argument</param>
        /// <param name="argumentValue">The argument's value</param>
        public static void CheckNotNullOrEmpty(string argumentName, string argumentValue)
        {
            // This makes the same call as CheckNotEmpty for strings, so both overloads treat null
            // and empty text alike.
            EmptyStringArgumentException.Check(argumentName, argumentValue);
        }

        /// <summary>
        /// Checks the passed in collection with NullCollectionElementException.Check.
        /// </summary>
        /// <param name="argumentName">The name of the argument</param>
        /// <param name="collection">The argument's value</param>
        public static void CheckForNullElements(string argumentName, ICollection collection)
        {
            // Only the collection's elements are checked here; pair this with CheckNotNull where
            // the collection itself may be null.
            NullCollectionElementException.Check(argumentName, collection);
        }
        /// <summary>
        /// Checks the passed in collection with NullCollectionElementException.CheckGeneric.
        /// </summary>
        /// <param name="argumentName">The name of the argument</param>
        /// <param name="collection">The argument's value</param>
        public static void CheckForNullElementsGeneric<T>(string argumentName, ICollection<T> collection)
        {
            // The generic form takes ICollection<T> directly, so typed collections need no cast to
            // the non-generic interface.
            NullCollectionElementException.CheckGeneric<T>(argumentName, collection);
        }


    }
}

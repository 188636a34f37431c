using System;

namespace LansaRio.Common.Util.Error
{
   /// <summary>
   /// The exception that is thrown when an argument was null.
   /// </summary>
   [Serializable]
   public class NullArgumentException : ArgumentException
   {
      /// <summary>
      /// The message string which is used as an exception message when there is no object available that can be used to construct it.
      /// </summary>
      internal const string __SSRES__USER = "TODO: NEED TO ADD EXCEPTION RESOURCE MESSAGE";

      /// <summary>
      /// Initializes a new instance of the <see cref="NullArgumentException"/> class.
      /// </summary>
      /// <param name="argumentName">Name of the argument which was null.</param>
      public NullArgumentException( string argumentName )
         : base( "The argument '" + argumentName + "' was null", argumentName )
      {
      }

      /// <summary>
      /// Check the specified argumentValue is not null, throwing an exception if it is.
      /// </summary>
      /// <param name="argumentName">Name of the argument being checked.</param>
      /// <param name="argumentValue">Value to check.</param>
      public static void Check( string argumentName, object argumentValue )
      {
	      // Only null fails; empty strings and default values pass.
	      if( argumentValue == null )
	      {
		      // The argument name becomes ParamName and also appears in the message.
		      throw new NullArgumentException(argumentName);
	      }
      }
   }
}

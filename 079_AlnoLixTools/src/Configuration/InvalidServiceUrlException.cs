/*
 * Exception with fixed resource texts; unlike the registry exception, its wrapping constructor
 * passes the inner exception to the base first, then the message and the Messages value.
 */
using System;
using Torvodex.Common;
using AlnoLix.Resource;

namespace AlnoLix.Tools.Configuration
{
    [Serializable()]
    public class InvalidServiceUrlException : DWException
    {
        public InvalidServiceUrlException() :
            base(Strings_Exceptions.Exp_InvalidServiceUrlException, Messages.Mgs_DWCoreToolsInvalidServiceUrlException) { }

        public InvalidServiceUrlException(Exception inner) :
            base(inner, Strings_Exceptions.Exp_InvalidServiceUrlException, Messages.Mgs_DWCoreToolsInvalidServiceUrlException) { }
    }
}
